' Writes one value into one named parameter of one Revit element, taken from the form or, when
' ExcelIndex is set, from a spreadsheet row. After refusing elements another user has checked out,
' it routes by name: panel and circuit columns go to PlaceElementOnCircuitNumber, pseudo-names
' such as type, family, location, rotation and view style use dedicated API calls or are skipped,
' and other names are matched against type and instance parameters and written by storage type. It
' clears the shared TypeName, FamilyName and CheckString fields and returns an empty string or a
' user message. MyDoc needs an open transaction.
Imports System.Runtime.InteropServices
Imports System.Management
Imports Autodesk.Revit
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Architecture
Imports System.IO
Imports System.Runtime.CompilerServices
Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

    '----------Write values to element parameters----------
    Function WriteElementParameters(ByVal currentElement As Element, ByVal TypeInstanceOrBoth As String, ByVal ExactNameMatch As Boolean, ByVal ParamNameToSet As String, ByVal ParamValueToSet As String,
                                    ByVal MyTransaction As Transaction, ByVal MyDoc As Document, Optional ByVal ExcelIndex As Integer = -1) As String
        ' ErrorToReport collects the message returned to the caller. TypeInstanceOrBoth selects
        ' which parameter sets the generic path searches ("Type", "Instance" or "Both").
        ' ExactNameMatch switches between equal names and case-insensitive containment. ExcelIndex
        ' stays -1 when the value does not come from a spreadsheet row; otherwise it selects the
        ' row in AllParametersFromExcel used to fetch companion panel or circuit values. Many
        ' early exits return this variable while it is still empty, so those names are skipped
        ' without a message.
        Dim ErrorToReport As String = ""

        ' Checkout status only matters in workshared models. Only OwnedByOtherUser blocks the
        ' write; elements owned by the current user or not owned at all continue.
        If MyDoc.IsWorkshared Then
            'check if the element is checked out by someone else, if it is, error out
            Dim ElementCheckoutStatus As CheckoutStatus = WorksharingUtils.GetCheckoutStatus(MyDoc, currentElement.Id)
            If ElementCheckoutStatus = CheckoutStatus.OwnedByOtherUser Then
                ' The tooltip info supplies the owner's name for the message. This return ends all
                ' work for the element, so none of the branches below runs for it.
                Dim wti As WorksharingTooltipInfo = WorksharingUtils.GetWorksharingTooltipInfo(MyDoc, currentElement.Id)
                Return "Element " & currentElement.Id.ToString & " is owned by another user and cannot be updated. Current owner is " & wti.Owner
            End If
        End If

        ' These labels are the user-visible, localized names of built-in parameters, so the
        ' comparisons below match what the user sees whatever language Revit runs in. Several
        ' branches also compare against English literals such as "Type" or "family", so either
        ' spelling reaches the same branch.
        Dim FamilyString As String = LabelUtils.GetLabelFor(BuiltInParameter.ALL_MODEL_FAMILY_NAME)
        Dim TypeString As String = LabelUtils.GetLabelFor(BuiltInParameter.ELEM_TYPE_PARAM)
        Dim FamilyAndTypeString As String = LabelUtils.GetLabelFor(BuiltInParameter.ELEM_FAMILY_AND_TYPE_PARAM)
        Dim CategoryString As String = LabelUtils.GetLabelFor(BuiltInParameter.ELEM_CATEGORY_PARAM)
        Dim SheetNumberString As String = LabelUtils.GetLabelFor(BuiltInParameter.VIEWER_SHEET_NUMBER)
        Dim CircuitNumberString As String = LabelUtils.GetLabelFor(BuiltInParameter.RBS_ELEC_CIRCUIT_NUMBER)
        Dim PanelString As String = LabelUtils.GetLabelFor(BuiltInParameter.RBS_ELEC_CIRCUIT_PANEL_PARAM)

        ' HasElectrical decides whether the value goes to PlaceElementOnCircuitNumber instead of a
        ' normal parameter write. A family instance qualifies only when the value comes from a
        ' spreadsheet row, the column is the circuit number or panel, and the instance's MEP model
        ' has at least one connector in the electrical domain. An instance with only duct or pipe
        ' connectors keeps the normal path.
        Dim HasElectrical As Boolean = False
        If ExcelIndex <> -1 Then
            If ParamNameToSet = CircuitNumberString Or ParamNameToSet = PanelString Then
                Dim FamilyInstanceComponent As FamilyInstance = TryCast(currentElement, FamilyInstance)
                If FamilyInstanceComponent IsNot Nothing Then
                    Dim MEPModelComponent As MEPModel = FamilyInstanceComponent.MEPModel
                    If MEPModelComponent IsNot Nothing Then
                        Dim ElectricalSystemsAssoc As HashSet(Of ElectricalSystem) = MEPModelComponent.GetElectricalSystems()
                        Dim VarConMan As ConnectorManager
                        ' Reading the connector manager can throw for some MEP models. The
                        ' exception is discarded, and a Nothing result only leaves
                        ' HasElectricalSystem false, so such elements fall through to the generic
                        ' parameter path.
                        Try
                            VarConMan = MEPModelComponent.ConnectorManager
                        Catch ex As Exception
                            Dim tester As String = ""
                        End Try
                        Dim VarConSet As ConnectorSet = Nothing
                        If VarConMan IsNot Nothing Then
                            Try
                                ' Same treatment for the connector set: a failure leaves VarConSet
                                ' as Nothing and the loop below is skipped.
                                VarConSet = VarConMan.Connectors
                            Catch ex As Exception
                                Dim tester As String = ""
                            End Try
                        End If
                        Dim HasElectricalSystem As Boolean = False
                        If VarConSet IsNot Nothing Then
                            ' The loop stops at the first connector in the electrical domain; one
                            ' is enough to treat the instance as electrical.
                            For Each varcon As Connector In VarConSet
                                If varcon.Domain = Domain.DomainElectrical Then
                                    HasElectricalSystem = True
                                    Exit For
                                End If
                            Next
                        End If
                        If HasElectricalSystem Then
                            HasElectrical = True
                        End If
                    End If
                End If
            End If
        End If

        ' An electrical system element qualifies when the panel is written, whether or not the
        ' value comes from a spreadsheet row.
        If ParamNameToSet = PanelString Then
            Dim ElectricalSystemComponent As ElectricalSystem = TryCast(currentElement, ElectricalSystem)
            If ElectricalSystemComponent IsNot Nothing Then
                HasElectrical = True
            End If
        End If

        'Handle Electrical Conditions here
        If HasElectrical Then
            ' Panel and circuit number are applied together. The column being written supplies its
            ' own value, and the partner value is read from the same spreadsheet row. Either
            ' temporary value stays empty when its column is not part of the write.
            Dim TempPanelName As String = ""
            Dim TempCircuitNumber As String = ""
            If ParamNameToSet = CircuitNumberString Then
                TempCircuitNumber = ParamValueToSet
                If ParameterNamesToWrite.Contains(PanelString) Then
                    ' The partner's position is its index in ParameterNamesToWrite, which is
                    ' expected to line up with the fields of the row's ValuesToWrite string,
                    ' separated by a pipe followed by a tab. Example: with names {Mark, Panel,
                    ' Circuit Number}, writing Circuit Number counts past Mark and stops at Panel,
                    ' giving PanelIndex 1. GetSpecificValueFromString uses that index to pull the
                    ' panel name from the row.
                    Dim PanelIndex As Integer = 0
                    For Each ParamToWrite As String In ParameterNamesToWrite
                        If ParamToWrite = PanelString Then
                            Exit For
                        End If
                        PanelIndex += 1
                    Next
                    TempPanelName = GetSpecificValueFromString(AllParametersFromExcel(ExcelIndex).ValuesToWrite, PanelIndex, "|" & vbTab)
                End If
            End If
            If ParamNameToSet = PanelString Then
                TempPanelName = ParamValueToSet
                If ParameterNamesToWrite.Contains(CircuitNumberString) Then
                    ' Mirror of the lookup above: the circuit number's column position picks its
                    ' field from the same row string.
                    Dim CircuitIndex As Integer = 0
                    For Each ParamToWrite As String In ParameterNamesToWrite
                        If ParamToWrite = CircuitNumberString Then
                            Exit For
                        End If
                        CircuitIndex += 1
                    Next
                    TempCircuitNumber = GetSpecificValueFromString(AllParametersFromExcel(ExcelIndex).ValuesToWrite, CircuitIndex, "|" & vbTab)
                End If
            End If
            ' When both columns are present, the element is placed once per row, on the panel
            ' column's pass, because both values are already known from the row. The circuit
            ' number pass only collects, which keeps the placement from running twice. With only
            ' one of the two columns, the placement runs with the other value left empty.
            If ParameterNamesToWrite.Contains(CircuitNumberString) And ParameterNamesToWrite.Contains(PanelString) Then
                If ParamNameToSet = PanelString Then
                    PlaceElementOnCircuitNumber(currentElement, TempPanelName, TempCircuitNumber)
                End If
            Else
                PlaceElementOnCircuitNumber(currentElement, TempPanelName, TempCircuitNumber)
            End If
        ElseIf ParamNameToSet = "Type" Or ParamNameToSet = TypeString Then
            'Using the changetypeid method here for a better type change operation
            TypeName = GetTypeStringFromElement(currentElement, MyDoc)
            ' TypeName and FamilyName are form-level fields filled from the element. When the
            ' current type name already equals the value, nothing changes and the empty return
            ' counts as success.
            If TypeName = ParamValueToSet Then
                Return ""
            End If
            ' GetValidTypes returns the ids of types this element may switch to. Only these are
            ' searched, so a type with the right name that is incompatible with the element is
            ' never chosen.
            Dim MyValidIDs As ICollection(Of ElementId) = currentElement.GetValidTypes()

            FamilyName = GetFamilyStringFromElement(currentElement, MyDoc)
            Try
                ' Walls and floors are switched through their WallType and FloorType properties,
                ' chosen by the element's family string compared ignoring case. The first valid
                ' type whose name equals the value exactly, with case, wins.
                If FamilyName.ToLower = "wall" Then
                    Dim varWall As Wall = TryCast(currentElement, Wall)
                    If varWall IsNot Nothing Then
                        Dim MyWallType As WallType = Nothing
                        For Each ElemID As ElementId In MyValidIDs
                            Dim elem As Element = MyDoc.GetElement(ElemID)
                            Dim elemWallType As WallType = TryCast(elem, WallType)
                            If elemWallType Is Nothing Then
                                Continue For
                            Else
                                If elemWallType.Name = ParamValueToSet Then
                                    MyWallType = elemWallType
                                    Exit For
                                End If
                            End If
                        Next
                        If MyWallType IsNot Nothing Then
                            varWall.WallType = MyWallType
                        Else
                            ' No valid wall type has that name, so the wall's current type is
                            ' renamed instead. Every wall using that type shows the new name.
                            varWall.WallType.Name = ParamValueToSet
                        End If
                    End If
                ElseIf FamilyName.ToLower = "floor" Then
                    Dim varFloor As Floor = TryCast(currentElement, Floor)
                    If varFloor IsNot Nothing Then
                        Dim MyFloorType As FloorType = Nothing
                        For Each ElemID As ElementId In MyValidIDs
                            Dim elem As Element = MyDoc.GetElement(ElemID)
                            Dim elemFloorType As FloorType = TryCast(elem, FloorType)
                            If elemFloorType Is Nothing Then
                                Continue For
                            Else
                                If elemFloorType.Name = ParamValueToSet Then
                                    MyFloorType = elemFloorType
                                    Exit For
                                End If
                            End If
                        Next

                        If MyFloorType IsNot Nothing Then
                            varFloor.FloorType = MyFloorType
                        Else
                            ' Same fallback for floors: the floor's current type is renamed, which
                            ' every floor of that type shows.
                            varFloor.FloorType.Name = ParamValueToSet
                        End If
                    End If
                Else
                    ' For other elements, a valid type qualifies when its family string equals
                    ' this element's or is an annotation symbol type, and its name equals the
                    ' value exactly. The first such type ends the search. A FamilySymbol and a
                    ' plain ElementType are both applied with ChangeTypeId, the symbol taking
                    ' precedence.
                    Dim ValidFamilySymbol As FamilySymbol = Nothing
                    Dim ValidElementType As ElementType = Nothing
                    For Each ElemID As ElementId In MyValidIDs
                        Dim FamStr As String = GetFamilyStringFromElement(MyDoc.GetElement(ElemID), MyDoc)
                        If FamilyName = FamStr Or FamStr.ToLower = "annotationsymboltype" Then
                            If MyDoc.GetElement(ElemID).Name = ParamValueToSet Then
                                Dim MyElem As Element = MyDoc.GetElement(ElemID)
                                Dim ElemFamilySymbol As FamilySymbol = TryCast(MyElem, FamilySymbol)
                                If ElemFamilySymbol IsNot Nothing Then
                                    ValidFamilySymbol = ElemFamilySymbol
                                Else
                                    Dim ElemNonFamilySymbol As ElementType = TryCast(MyElem, ElementType)
                                    If ElemNonFamilySymbol IsNot Nothing Then
                                        ValidElementType = ElemNonFamilySymbol
                                    End If
                                End If
                                Exit For
                            End If
                        End If
                    Next
                    If ValidFamilySymbol IsNot Nothing Then
                        currentElement.ChangeTypeId(ValidFamilySymbol.Id)
                    ElseIf ValidElementType IsNot Nothing Then
                        currentElement.ChangeTypeId(ValidElementType.Id)
                    Else
                        ' With no matching type, the element's current type is renamed to the
                        ' value, which affects every element of that type.
                        MyDoc.GetElement(currentElement.GetTypeId).Name = ParamValueToSet
                    End If
                End If
            Catch ex As Exception
                ' Exceptions from switching or renaming are discarded, so a failed type change
                ' returns an empty string just like a successful one.
                Dim tester As String = ""
            End Try
            CheckString = ""
        ElseIf ParamNameToSet.ToLower = "family" Or ParamNameToSet.ToLower = FamilyString.ToLower Then
            Dim FamInstance As FamilyInstance = TryCast(currentElement, FamilyInstance)
            If FamInstance IsNot Nothing Then
                If ParamValueToSet IsNot Nothing Then
                    If ParamValueToSet <> "" Then
                        Try
                            FamInstance.Symbol.Family.Name = ParamValueToSet
                        Catch ex As Exception
                            Dim test As String = ""
                        End Try
                    End If
                End If
            End If
            TypeName = "" 'Setting to empty string forces type to repopulate
            FamilyName = "" 'Setting to empty string forces family name to repopulate
            CheckString = "" 'Reset the Check String
        ElseIf ParamNameToSet.ToLower = "family and type" Or ParamNameToSet.ToLower = FamilyAndTypeString.ToLower Then
            ' Family and Type is never written here; the branch only clears the cached names so
            ' they are read again.
            TypeName = "" 'Setting to empty string forces type to repopulate
            FamilyName = "" 'Setting to empty string forces family name to repopulate
            CheckString = "" 'Reset the Check String
        ElseIf ParamNameToSet.ToLower = "category" Or ParamNameToSet.ToLower = CategoryString.ToLower Then
            'Do not change Category
            CheckString = ""
        ElseIf ParamNameToSet.ToLower = "space.boundary" Then
            ' These names, together with the revision fields, GUID, room and space prefixes, host,
            ' tag text, wall width, geometry, file path and element id further down, have no write
            ' path. Returning the still-empty ErrorToReport skips them with no message and
            ' bypasses the not-found check at the end.
            Return ErrorToReport
        ElseIf ParamNameToSet.ToLower = "worksharing.createdby" Then
            Return ErrorToReport
        ElseIf ParamNameToSet.ToLower = "worksharing.currentowner" Then
            Return ErrorToReport
        ElseIf ParamNameToSet.ToLower = "worksharing.lastupdateincentralby" Then
            Return ErrorToReport
        ElseIf ParamNameToSet.ToLower = "family.isinplace" Then
            Return ErrorToReport
        ElseIf ParamNameToSet.ToLower = "circuit." & LabelUtils.GetLabelFor(BuiltInParameter.RBS_ELEC_CIRCUIT_PATH_OFFSET_PARAM).ToLower Then
            Dim testError As String = ""
            Try
                Dim ElectricalSystemComponent As ElectricalSystem = TryCast(currentElement, ElectricalSystem)
                If ElectricalSystemComponent IsNot Nothing Then
                    ParamValueToSet = ConvertProjectUnitsToFeet(ParamValueToSet)
                    Dim currentPathCalculationValue As Double = ElectricalSystemComponent.PathOffset
                    If currentPathCalculationValue = 1 Then
                        ' The string is converted to Double implicitly on assignment. Text that
                        ' does not parse throws, and the catch below discards the exception.
                        ElectricalSystemComponent.PathOffset = ParamValueToSet
                    Else
                        If Math.Round(ElectricalSystemComponent.PathOffset, 9) <> Math.Round(CDbl(ParamValueToSet), 9) Then
                            ElectricalSystemComponent.PathOffset = ParamValueToSet
                        End If
                    End If
                End If
            Catch ex As Exception
                Dim tester As String = ""
            End Try
        ElseIf ParamNameToSet.ToLower = "circuit." & LabelUtils.GetLabelFor(BuiltInParameter.RBS_ELEC_CIRCUIT_PATH_MODE_PARAM).ToLower Then
            ' Path mode text must equal an enum member name exactly (Custom, FarthestDevice or
            ' AllDevices). Any other value changes nothing. The mode is only assigned when it
            ' differs from the current one.
            Try
                Dim ElectricalSystemComponent As ElectricalSystem = TryCast(currentElement, ElectricalSystem)
                If ElectricalSystemComponent IsNot Nothing Then
                    Dim currentPathString As String = ElectricalCircuitPathMode.Custom.ToString
                    If ParamValueToSet = ElectricalCircuitPathMode.Custom.ToString Then
                        If ElectricalSystemComponent.CircuitPathMode <> ElectricalCircuitPathMode.Custom Then
                            ElectricalSystemComponent.CircuitPathMode = ElectricalCircuitPathMode.Custom
                        End If
                    ElseIf ParamValueToSet = ElectricalCircuitPathMode.FarthestDevice.ToString Then
                        If ElectricalSystemComponent.CircuitPathMode <> ElectricalCircuitPathMode.FarthestDevice Then
                            ElectricalSystemComponent.CircuitPathMode = ElectricalCircuitPathMode.FarthestDevice
                        End If
                    ElseIf ParamValueToSet = ElectricalCircuitPathMode.AllDevices.ToString Then
                        If ElectricalSystemComponent.CircuitPathMode <> ElectricalCircuitPathMode.AllDevices Then
                            ElectricalSystemComponent.CircuitPathMode = ElectricalCircuitPathMode.AllDevices
                        End If
                    End If
                End If
            Catch ex As Exception
                Dim tester As String = ""
            End Try
        ElseIf ParamNameToSet = "Revision." & LabelUtils.GetLabelFor(BuiltInParameter.PROJECT_REVISION_NUM_ON_SHEET) Then
            Return ErrorToReport
        ElseIf ParamNameToSet = "Revision." & LabelUtils.GetLabelFor(BuiltInParameter.VIEWPORT_SHEET_NUMBER) Then
            Return ErrorToReport
        ElseIf ParamNameToSet = "Revision." & LabelUtils.GetLabelFor(BuiltInParameter.SHEET_CURRENT_REVISION_ISSUED_BY) Then
            Return ErrorToReport
        ElseIf ParamNameToSet.ToLower = "guid" Then
            Return ErrorToReport
        ElseIf ParamNameToSet.ToLower.StartsWith("space: ") Then
            Return ErrorToReport
        ElseIf ParamNameToSet.ToLower.StartsWith("room: ") Then
            Return ErrorToReport
        ElseIf ParamNameToSet.ToLower = "property.host" Then
            Return ErrorToReport
        ElseIf ParamNameToSet.ToLower = "property.text" Then
            ' Only text notes are changed. Any other element named here is left alone, and the
            ' branch ends with an empty string.
            Dim textNoteElement As TextNote = TryCast(currentElement, TextNote)
            If textNoteElement IsNot Nothing Then
                'check for if the checkbox_findreplace is checked, and if so, do the find and replace, otherwise change it all
                If CheckBox_FindReplace.Checked Then
                    If ParamValueToSet = "" Then
                        'value to search for is blank, abort
                        Return ""
                    End If
                    Dim existingTextValue As String = textNoteElement.Text
                    ' InStr on upper-cased copies makes the search case-insensitive. Replace with
                    ' CompareMethod.Text, start 1 and count -1 replaces every occurrence the same
                    ' way. Example: text "Room A room B", search "ROOM", replacement "Space" gives
                    ' "Space A Space B".
                    If InStr(UCase(existingTextValue), UCase(ParamValueToSet)) Then
                        ParamValueToSet = Replace(existingTextValue, ParamValueToSet, TextBox_replace.Text, 1, -1, CompareMethod.Text)
                        textNoteElement.Text = ParamValueToSet
                    Else
                        Return "" 'value to search for was not found, abort
                    End If
                Else
                    ' Without find/replace, the whole note text is replaced by the value as given.
                    textNoteElement.Text = ParamValueToSet
                End If
            End If
        ElseIf ParamNameToSet.ToLower = "property.tagtext" Then
            Return ErrorToReport
        ElseIf ParamNameToSet.ToLower = "location.endpointx" Then
            'Changes end point X coordinate for curve based elements
            If ParamValueToSet = "" Then
                'value to write to is blank, abort
                Return ""
            End If
            Dim NewEndPoint As XYZ
            ' Only elements located by a curve qualify. The current end point (index 1) is copied
            ' before the curve is replaced.
            Dim FrontWallCurve As LocationCurve = TryCast(currentElement.Location, LocationCurve) 'FrontWall Must be the same type or Cast fails
            If FrontWallCurve Is Nothing Then
                ' This branch returns Nothing rather than an empty string for elements without a
                ' location curve or with an unbound curve, so callers see Nothing for these skips.
                Return Nothing 'Not All Elements will be LocationCurves
            Else
                If FrontWallCurve.Curve.IsBound = False Then
                    Return Nothing 'Some Cases Will Sneak Through
                Else
                    NewEndPoint = New XYZ(FrontWallCurve.Curve.GetEndPoint(1).X, FrontWallCurve.Curve.GetEndPoint(1).Y, FrontWallCurve.Curve.GetEndPoint(1).Z) 'current end point
                End If
            End If

            ' The converted X, in feet, is compared with the old end X after rounding both to nine
            ' decimals. Only a real change rebuilds the location as a straight bound Line from the
            ' unchanged start point to the new end, so an arc also becomes a straight line.
            ' Example: end (10, 5, 0) and a value of 12 feet gives a line from the start to (12,
            ' 5, 0).
            ParamValueToSet = ConvertProjectUnitsToFeet(ParamValueToSet)
            If Math.Round(NewEndPoint.X, 9) <> Math.Round(CDbl(ParamValueToSet), 9) Then
                ' New XYZ receives the converted string, which VB converts to Double implicitly.
                Dim newEndpnt As New XYZ(ParamValueToSet, NewEndPoint.Y, NewEndPoint.Z)
                Dim Baseline As Line = Line.CreateBound(FrontWallCurve.Curve.GetEndPoint(0), newEndpnt)
                FrontWallCurve.Curve = CType(Baseline, Curve)
            End If
        ElseIf ParamNameToSet.ToLower = "location.endpointy" Then
            'Changes end point Y coordinate for curve based elements
            If ParamValueToSet = "" Then
                'value to write to is blank, abort
                Return ""
            End If
            Dim NewEndPoint As XYZ
            Dim FrontWallCurve As LocationCurve = TryCast(currentElement.Location, LocationCurve) 'FrontWall Must be the same type or Cast fails
            If FrontWallCurve Is Nothing Then
                Return Nothing 'Not All Elements will be LocationCurves
            Else
                If FrontWallCurve.Curve.IsBound = False Then
                    Return Nothing 'Some Cases Will Sneak Through
                Else
                    NewEndPoint = New XYZ(FrontWallCurve.Curve.GetEndPoint(1).X, FrontWallCurve.Curve.GetEndPoint(1).Y, FrontWallCurve.Curve.GetEndPoint(1).Z)  'current end point
                End If
            End If
            ' Same rebuild as the X case, changing only the Y of the end point.
            ParamValueToSet = ConvertProjectUnitsToFeet(ParamValueToSet)
            If Math.Round(NewEndPoint.Y, 9) <> Math.Round(CDbl(ParamValueToSet), 9) Then
                Dim newEndpnt As New XYZ(NewEndPoint.X, ParamValueToSet, NewEndPoint.Z)
                Dim Baseline As Line = Line.CreateBound(FrontWallCurve.Curve.GetEndPoint(0), newEndpnt)
                FrontWallCurve.Curve = CType(Baseline, Curve)
            End If
        ElseIf ParamNameToSet.ToLower = "location.endpointz" Then
            'Changes end point Z coordinate for curve based elements
            If ParamValueToSet = "" Then
                'value to write to is blank, abort
                Return ""
            End If
            Dim NewEndPoint As XYZ
            Dim FrontWallCurve As LocationCurve = TryCast(currentElement.Location, LocationCurve) 'FrontWall Must be the same type or Cast fails
            If FrontWallCurve Is Nothing Then
                Return Nothing 'Not All Elements will be LocationCurves
            Else
                If FrontWallCurve.Curve.IsBound = False Then
                    Return Nothing 'Some Cases Will Sneak Through
                Else
                    NewEndPoint = New XYZ(FrontWallCurve.Curve.GetEndPoint(1).X, FrontWallCurve.Curve.GetEndPoint(1).Y, FrontWallCurve.Curve.GetEndPoint(1).Z)  'current end point
                End If
            End If
            ' Same rebuild again, changing only the Z of the end point.
            ParamValueToSet = ConvertProjectUnitsToFeet(ParamValueToSet)
            If Math.Round(NewEndPoint.Z, 9) <> Math.Round(CDbl(ParamValueToSet), 9) Then
                Dim newEndpnt As New XYZ(NewEndPoint.X, NewEndPoint.Y, ParamValueToSet)
                Dim Baseline As Line = Line.CreateBound(FrontWallCurve.Curve.GetEndPoint(0), newEndpnt)
                FrontWallCurve.Curve = CType(Baseline, Curve)
            End If
        ElseIf ParamNameToSet.ToLower = "wall.width" Then
            Return ErrorToReport
        ElseIf ParamNameToSet.ToLower = "element.pinned" Then
            Try
                ' Pinned takes the text converted implicitly to Boolean. Text that cannot convert,
                ' or any failing assignment, throws, and the exception is discarded.
                currentElement.Pinned = ParamValueToSet
            Catch ex As Exception
                Dim tester As String = ""
            End Try
        ElseIf ParamNameToSet.ToLower = "location.x" Or ParamNameToSet.ToLower = "sharedcoordinates.x" Then
            If ParamValueToSet = "" Then
                'value to write to is blank, abort
                Return ""
            End If
            ' GetLocationInfoFromElement supplies the reference point that is moved. A Nothing
            ' StartPoint means the element has no usable location, and the branch returns Nothing.
            Dim MyLocationInformation As LocationInformation = GetLocationInfoFromElement(MyDoc, currentElement, currentElement.Document, Nothing, True)

            Dim BaseStartingPoint As XYZ = MyLocationInformation.StartPoint
            Dim BaseStartingPointShared As New XYZ
            If BaseStartingPoint Is Nothing Then
                Return Nothing 'Not All Elements will have a location
            End If
            ' For shared coordinates, the inverse of the active project location's total transform
            ' carries the project point into shared space. This keeps its shared Y and Z while X
            ' is replaced, and the forward transform further down carries the edited point back
            ' into project space.
            If ParamNameToSet.ToLower.Contains("sharedcoordinates") Then
                Dim ActiveProjLocation As Autodesk.Revit.DB.ProjectLocation = MyDoc.ActiveProjectLocation()
                Dim ToShared As Transform = ActiveProjLocation.GetTotalTransform().Inverse
                BaseStartingPointShared = ToShared.OfPoint(BaseStartingPoint)
            End If

            Dim IndependentTagCheck As IndependentTag = TryCast(currentElement, IndependentTag)
            ' The converted value stays a string and is passed to the XYZ constructor, where it is
            ' converted to Double implicitly.
            ParamValueToSet = ConvertProjectUnitsToFeet(ParamValueToSet)
            Dim newStartPnt As New XYZ(ParamValueToSet, BaseStartingPoint.Y, BaseStartingPoint.Z)
            If ParamNameToSet.ToLower.Contains("sharedcoordinates") Then
                Dim newStartPntShared As New XYZ(ParamValueToSet, BaseStartingPointShared.Y, BaseStartingPointShared.Z)
                Dim ActiveProjLocation As Autodesk.Revit.DB.ProjectLocation = MyDoc.ActiveProjectLocation()
                Dim FromShared As Transform = ActiveProjLocation.GetTotalTransform()
                newStartPnt = FromShared.OfPoint(newStartPntShared)
            End If
            ' An element whose location is a straight Line gets a new Line from the new start
            ' point to the old end, so only the start moves and the element stretches. Tags move
            ' their head instead. Everything else is moved whole by MoveAtoB from the old point to
            ' the new one.
            Dim LineCheck As Boolean = False
            Dim BaseLocationLine As LocationCurve = TryCast(currentElement.Location, LocationCurve)
            If BaseLocationLine IsNot Nothing Then
                If TypeOf BaseLocationLine.Curve Is Line Then
                    LineCheck = True
                End If
            End If
            'If a line
            If LineCheck Then
                ' Both values are rounded to nine decimals; equal values skip the rebuild.
                If Math.Round(BaseStartingPoint.X, 9) <> Math.Round(CDbl(ParamValueToSet), 9) Then
                    Dim baseline As Line = Line.CreateBound(newStartPnt, BaseLocationLine.Curve.GetEndPoint(1))
                    BaseLocationLine.Curve = CType(baseline, Curve)
                End If
            Else 'If not a line
                If IndependentTagCheck IsNot Nothing Then
                    IndependentTagCheck.TagHeadPosition = newStartPnt
                Else
                    MoveAtoB(MyDoc, currentElement, BaseStartingPoint, newStartPnt)
                End If
            End If
            CheckString = "" 'Reset the Check String
        ElseIf ParamNameToSet.ToLower = "location.y" Or ParamNameToSet.ToLower = "sharedcoordinates.y" Then
            If ParamValueToSet = "" Then
                'value to write to is blank, abort
                Return ""
            End If
            ' Same flow as the X branch with Y replaced: project or shared start point, then a
            ' line rebuild, tag head move or whole-element move.
            Dim MyLocationInformation As LocationInformation = GetLocationInfoFromElement(MyDoc, currentElement, currentElement.Document, Nothing, True)

            Dim BaseStartingPoint As XYZ = MyLocationInformation.StartPoint
            Dim BaseStartingPointShared As New XYZ
            If BaseStartingPoint Is Nothing Then
                Return Nothing 'Not All Elements will have a location
            End If
            If ParamNameToSet.ToLower.Contains("sharedcoordinates") Then
                Dim ActiveProjLocation As Autodesk.Revit.DB.ProjectLocation = MyDoc.ActiveProjectLocation()
                Dim ToShared As Transform = ActiveProjLocation.GetTotalTransform().Inverse
                BaseStartingPointShared = ToShared.OfPoint(BaseStartingPoint)
            End If

            Dim IndependentTagCheck As IndependentTag = TryCast(currentElement, IndependentTag)
            ParamValueToSet = ConvertProjectUnitsToFeet(ParamValueToSet)
            Dim newStartPnt As New XYZ(BaseStartingPoint.X, ParamValueToSet, BaseStartingPoint.Z)
            If ParamNameToSet.ToLower.Contains("sharedcoordinates") Then
                Dim newStartPntShared As New XYZ(BaseStartingPointShared.X, ParamValueToSet, BaseStartingPointShared.Z)
                Dim ActiveProjLocation As Autodesk.Revit.DB.ProjectLocation = MyDoc.ActiveProjectLocation()
                Dim FromShared As Transform = ActiveProjLocation.GetTotalTransform()
                newStartPnt = FromShared.OfPoint(newStartPntShared)
            End If
            Dim LineCheck As Boolean = False
            Dim BaseLocationLine As LocationCurve = TryCast(currentElement.Location, LocationCurve)
            If BaseLocationLine IsNot Nothing Then
                If TypeOf BaseLocationLine.Curve Is Line Then
                    LineCheck = True
                End If
            End If
            'If a line
            If LineCheck Then
                If Math.Round(BaseStartingPoint.Y, 9) <> Math.Round(CDbl(ParamValueToSet), 9) Then
                    Dim baseline As Line = Line.CreateBound(newStartPnt, BaseLocationLine.Curve.GetEndPoint(1))
                    BaseLocationLine.Curve = CType(baseline, Curve)
                End If
            Else 'If not a line
                If IndependentTagCheck IsNot Nothing Then
                    IndependentTagCheck.TagHeadPosition = newStartPnt
                Else
                    MoveAtoB(MyDoc, currentElement, BaseStartingPoint, newStartPnt)
                End If
            End If
            CheckString = "" 'Reset the Check String
        ElseIf ParamNameToSet.ToLower = "location.z" Or ParamNameToSet.ToLower = "sharedcoordinates.z" Then
            If ParamValueToSet = "" Then
                'value to write to is blank, abort
                Return ""
            End If
            ' Same flow as the X branch with Z replaced.
            Dim MyLocationInformation As LocationInformation = GetLocationInfoFromElement(MyDoc, currentElement, currentElement.Document, Nothing, True)

            Dim BaseStartingPoint As XYZ = MyLocationInformation.StartPoint
            Dim BaseStartingPointShared As New XYZ
            If BaseStartingPoint Is Nothing Then
                Return Nothing 'Not All Elements will have a location
            End If
            If ParamNameToSet.ToLower.Contains("sharedcoordinates") Then
                Dim ActiveProjLocation As Autodesk.Revit.DB.ProjectLocation = MyDoc.ActiveProjectLocation()
                Dim ToShared As Transform = ActiveProjLocation.GetTotalTransform().Inverse
                BaseStartingPointShared = ToShared.OfPoint(BaseStartingPoint)
            End If

            Dim IndependentTagCheck As IndependentTag = TryCast(currentElement, IndependentTag)
            ParamValueToSet = ConvertProjectUnitsToFeet(ParamValueToSet)
            Dim newStartPnt As New XYZ(BaseStartingPoint.X, BaseStartingPoint.Y, ParamValueToSet)
            If ParamNameToSet.ToLower.Contains("sharedcoordinates") Then
                Dim newStartPntShared As New XYZ(BaseStartingPointShared.X, BaseStartingPointShared.Y, ParamValueToSet)
                Dim ActiveProjLocation As Autodesk.Revit.DB.ProjectLocation = MyDoc.ActiveProjectLocation()
                Dim FromShared As Transform = ActiveProjLocation.GetTotalTransform()
                newStartPnt = FromShared.OfPoint(newStartPntShared)
            End If
            Dim LineCheck As Boolean = False
            Dim BaseLocationLine As LocationCurve = TryCast(currentElement.Location, LocationCurve)
            If BaseLocationLine IsNot Nothing Then
                If TypeOf BaseLocationLine.Curve Is Line Then
                    LineCheck = True
                End If
            End If
            'If a line
            If LineCheck Then
                If Math.Round(BaseStartingPoint.Z, 9) <> Math.Round(CDbl(ParamValueToSet), 9) Then
                    Dim baseline As Line = Line.CreateBound(newStartPnt, BaseLocationLine.Curve.GetEndPoint(1))
                    BaseLocationLine.Curve = CType(baseline, Curve)
                End If
            Else 'If not a line
                If IndependentTagCheck IsNot Nothing Then
                    IndependentTagCheck.TagHeadPosition = newStartPnt
                Else
                    MoveAtoB(MyDoc, currentElement, BaseStartingPoint, newStartPnt)
                End If
            End If
            CheckString = "" 'Reset the Check String
        ElseIf ParamNameToSet.ToLower = "geometry.edges" Then
            Return ErrorToReport
        ElseIf ParamNameToSet.ToLower = "geometry.center.x" Then
            Return ErrorToReport
        ElseIf ParamNameToSet.ToLower = "geometry.center.y" Then
            Return ErrorToReport
        ElseIf ParamNameToSet.ToLower = "geometry.center.z" Then
            Return ErrorToReport
        ElseIf ParamNameToSet.ToLower = "project.filepath" Then
            Return ErrorToReport
        ElseIf ParamNameToSet.ToLower = "property.isworkplaneflipped" Then
            ' IsWorkPlaneFlipped receives the text implicitly converted to Boolean. Elements that
            ' are not family instances are ignored, and a failing assignment is discarded.
            Dim tempFamInstance As FamilyInstance = TryCast(currentElement, FamilyInstance)
            Try
                If tempFamInstance IsNot Nothing Then
                    tempFamInstance.IsWorkPlaneFlipped = ParamValueToSet
                End If
            Catch ex As Exception
                Dim tester As String = ""
            End Try
        ElseIf ParamNameToSet.ToLower = "property.mirrored" Then
            ' Mirrored is read-only in the API, so the state is changed by flipping the facing.
            ' "0" on a mirrored instance or "1" on an unmirrored one triggers flipFacing; any
            ' other text does nothing. Instances that cannot flip facing are left as they are.
            Dim tempFamInstance As FamilyInstance = TryCast(currentElement, FamilyInstance)
            Try
                If tempFamInstance IsNot Nothing Then
                    If (tempFamInstance.Mirrored And ParamValueToSet = "0") Or (Not tempFamInstance.Mirrored And ParamValueToSet = "1") Then
                        If tempFamInstance.CanFlipFacing Then
                            tempFamInstance.flipFacing()
                        End If
                    End If
                End If
            Catch ex As Exception
                Dim tester As String = ""
            End Try
        ElseIf ParamNameToSet.ToLower = "view.visualstyle" Then
            Try
                ' Recognized names, compared ignoring case, map to display styles. Any other text,
                ' blank included, keeps the default hidden line (HLR), so an unknown value still
                ' sets that style.
                Dim ViewStyle As DisplayStyle = DisplayStyle.HLR
                If ParamValueToSet.ToLower = "hidden line" Then
                    ViewStyle = DisplayStyle.HLR
                ElseIf ParamValueToSet.ToLower = "wireframe" Then
                    ViewStyle = DisplayStyle.Wireframe
                ElseIf ParamValueToSet.ToLower = "shaded" Then
                    ViewStyle = DisplayStyle.ShadingWithEdges
                ElseIf ParamValueToSet.ToLower = "consistent colors" Then
                    ViewStyle = DisplayStyle.FlatColors
                ElseIf ParamValueToSet.ToLower = "realistic" Then
                    ViewStyle = DisplayStyle.RealisticWithEdges
                End If

                ' The casts try plan, 3D and section views before the base View, and each sets the
                ' same DisplayStyle property. Non-view elements are left unchanged, and a view
                ' that rejects the style throws into the catch, which discards it.
                Dim ViewPlanElement As ViewPlan = TryCast(currentElement, ViewPlan)
                If ViewPlanElement IsNot Nothing Then
                    ViewPlanElement.DisplayStyle = ViewStyle
                Else
                    Dim ThreeDViewElement As View3D = TryCast(currentElement, View3D)
                    If ThreeDViewElement IsNot Nothing Then
                        ThreeDViewElement.DisplayStyle = ViewStyle
                    Else
                        Dim SectionViewElement As ViewSection = TryCast(currentElement, ViewSection)
                        If SectionViewElement IsNot Nothing Then
                            SectionViewElement.DisplayStyle = ViewStyle
                        Else
                            Dim ViewElement As View = TryCast(currentElement, View)
                            If ViewElement IsNot Nothing Then
                                ViewElement.DisplayStyle = ViewStyle
                            Else
                                'Do nothing at this time, but there are other types of views available if needed in the future
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
                'Cannot write to all elements of this type
                Dim tester As String = ""
            End Try
        ElseIf ParamNameToSet.ToLower = "elementid" Then
            Return ErrorToReport
        ElseIf ParamNameToSet.ToLower = "rotation.degrees" Then
            If ParamValueToSet = "" Then
                'value to write to is blank, abort
                Return ""
            End If
            ' A family instance is rotated about a vertical axis through its location point so
            ' that its hand orientation points at the requested angle in degrees. The angle is
            ' measured counterclockwise from the X axis, as Atan2 returns it.
            Dim tempFamInstance As FamilyInstance = TryCast(currentElement, FamilyInstance)
            If tempFamInstance IsNot Nothing Then
                'For FamilyInstances
                Dim BaseFacing As New XYZ
                BaseFacing = tempFamInstance.FacingOrientation
                Dim BaseSide As New XYZ
                BaseSide = tempFamInstance.HandOrientation
                ' When facing points almost straight along Z, the hand direction is first turned a
                ' quarter turn clockwise in plan by mapping (x, y) to (y, -x). It is then negated
                ' once for a flipped work plane and once more for flipped facing. Example: hand
                ' (1, 0, 0) becomes (0, -1, 0), and with a flipped work plane (0, 1, 0).
                If Math.Abs(BaseFacing.X) < 0.0001 And Math.Abs(BaseFacing.Y) < 0.0001 Then
                    BaseSide = New XYZ(BaseSide.Y, -(BaseSide.X), BaseSide.Z)
                    BaseFacing = New XYZ(BaseSide.Y, -(BaseSide.X), BaseSide.Z)
                    If tempFamInstance.CanFlipWorkPlane Then
                        If tempFamInstance.IsWorkPlaneFlipped Then
                            BaseSide = New XYZ(-(BaseSide.X), -(BaseSide.Y), BaseSide.Z)
                            BaseFacing = New XYZ(-(BaseSide.X), -(BaseSide.Y), BaseSide.Z)
                        End If
                    End If
                    If tempFamInstance.CanFlipFacing Then
                        If tempFamInstance.FacingFlipped Then
                            BaseSide = New XYZ(-(BaseSide.X), -(BaseSide.Y), BaseSide.Z)
                            BaseFacing = New XYZ(-(BaseSide.X), -(BaseSide.Y), BaseSide.Z)
                        End If
                    End If
                End If
                ' Atan2 of the hand direction gives the current angle in radians, within -pi to
                ' pi. Example: hand (0, -1, 0) gives -pi/2. Entering 270 gives 3pi/2 + pi/2 = 2pi,
                ' which exceeds pi and is wrapped to 0, so the rotation is skipped.
                Dim BaseValue As Double = Math.Atan2(BaseSide.Y, BaseSide.X)

                Dim DeltaTheta As Double = (CDbl(ParamValueToSet) * Math.PI / 180) - BaseValue
                ' Only one wrap is applied, and only to differences above pi. Differences at or
                ' below pi, negative ones included, are used as they are.
                If DeltaTheta > Math.PI Then
                    DeltaTheta = DeltaTheta - (2 * Math.PI)
                End If
                If DeltaTheta < 0.0001 And DeltaTheta > -0.0001 Then
                    'Rotation is too small and causes errors on commit, skip rotation
                Else
                    Dim myAxis As Line
                    Dim glassPoint As XYZ
                    ' The axis is a vertical unit line through the location point's X and Y. An
                    ' instance without a location point rotates about the project origin.
                    Dim LocationPointElement As LocationPoint = TryCast(currentElement.Location, LocationPoint)
                    If LocationPointElement Is Nothing Then
                        glassPoint = New XYZ(0.0, 0.0, 0.0)
                    Else
                        glassPoint = New XYZ(LocationPointElement.Point.X, LocationPointElement.Point.Y, LocationPointElement.Point.Z)
                    End If
                    myAxis = Line.CreateBound(New XYZ(glassPoint.X, glassPoint.Y, 0.0), New XYZ(glassPoint.X, glassPoint.Y, 1.0))

                    ' RotateElement turns by DeltaTheta radians about the upward axis, so positive
                    ' values turn counterclockwise seen from above.
                    ElementTransformUtils.RotateElement(MyDoc, currentElement.Id, myAxis, DeltaTheta)
                End If
            Else
                'For Non-FamilyInstances
                Dim LocationCurveElement As LocationCurve = TryCast(currentElement.Location, LocationCurve) 'Selected Line Must be the same type or Cast fails
                ' Curve-based elements use the start-to-end direction in plan as their current
                ' angle, and the axis runs vertically through the start point, so the start stays
                ' in place. Example: a line from (0, 0) to (0, 10) has angle pi/2; entering 0
                ' gives DeltaTheta -pi/2, a clockwise quarter turn. Unbound curves are left alone.
                If LocationCurveElement IsNot Nothing Then
                    Dim LineCurveElement As Curve = LocationCurveElement.Curve
                    If LineCurveElement.IsBound = False Then
                        'Some Cases Will Sneak Through
                    Else
                        If LocationCurveElement.Curve.GetEndPoint(1) IsNot Nothing Then
                            Dim BaseValue As Double = Math.Atan2((LocationCurveElement.Curve.GetEndPoint(1).Y - LocationCurveElement.Curve.GetEndPoint(0).Y), (LocationCurveElement.Curve.GetEndPoint(1).X - LocationCurveElement.Curve.GetEndPoint(0).X))
                            ' The difference is used as computed, without wrapping, and
                            ' differences within 0.0001 radians are skipped as in the family
                            ' branch.
                            Dim DeltaTheta As Double = (CDbl(ParamValueToSet) * Math.PI / 180) - BaseValue
                            If DeltaTheta < 0.0001 And DeltaTheta > -0.0001 Then
                                'Rotation is too small and causes errors on commit, skip rotation
                            Else
                                Dim myAxis As Line
                                Dim glassPoint As XYZ
                                If LocationCurveElement Is Nothing Then
                                    glassPoint = New XYZ(0.0, 0.0, 0.0)
                                Else
                                    glassPoint = New XYZ(LocationCurveElement.Curve.GetEndPoint(0).X, LocationCurveElement.Curve.GetEndPoint(0).Y, LocationCurveElement.Curve.GetEndPoint(0).Z)
                                End If
                                myAxis = Line.CreateBound(New XYZ(glassPoint.X, glassPoint.Y, 0.0), New XYZ(glassPoint.X, glassPoint.Y, 1.0))

                                ElementTransformUtils.RotateElement(MyDoc, currentElement.Id, myAxis, DeltaTheta)
                            End If
                        End If
                    End If
                End If
            End If
            CheckString = "" 'Reset the Check String
        Else
            'Use deeper ParamName Check
            Dim InstanceFound As Boolean = False
            ' Generic path. Type parameters come from GetTypeParameterSetIterator, which may give
            ' Nothing. A parameter matches by exact name or, when ExactNameMatch is off, when its
            ' name contains the requested text ignoring case, so one request can write several
            ' type parameters. InstanceFound is set on any name match, even if the parameter is
            ' then skipped or the write fails.
            If TypeInstanceOrBoth = "Type" Or TypeInstanceOrBoth = "Both" Then
                Dim TypeIterator As ParameterSetIterator = GetTypeParameterSetIterator(currentElement, MyDoc)
                If TypeIterator Is Nothing Then
                    'Do Nothing
                Else
                    ' FindValueString keeps the original search text because ParamValueToSet is
                    ' overwritten by each replacement. Every matching parameter is therefore
                    ' searched for the same original text.
                    Dim FindValueString As String = ParamValueToSet
                    While TypeIterator.MoveNext
                        Dim TypeParameter As Parameter = TypeIterator.Current
                        If (ExactNameMatch And TypeParameter.Definition.Name = ParamNameToSet) Or (Not ExactNameMatch And InStr(UCase(TypeParameter.Definition.Name), UCase(ParamNameToSet))) Then
                            InstanceFound = True
                            If CheckBox_FindReplace.Checked Then
                                ' With find/replace on, an empty search ends the whole loop. A
                                ' parameter that does not contain the search text is skipped, and
                                ' the loop moves to the next one.
                                If FindValueString = "" Then
                                    'value to search for is blank, abort
                                    Exit While
                                End If
                                Dim existingParamValue As String = ReturnParameterValue(TypeParameter, MyDoc, False) 'get the existing value
                                If InStr(UCase(existingParamValue), UCase(FindValueString)) Then
                                    ParamValueToSet = Replace(existingParamValue, FindValueString, TextBox_replace.Text, 1, -1, CompareMethod.Text)
                                Else
                                    Continue While 'value to search for was not found, abort
                                End If
                            End If
                            'the workset parameter is not written here
                            Dim WorksetParamName As String = LabelUtils.GetLabelFor(BuiltInParameter.ELEM_PARTITION_PARAM)
                            ' The workset parameter and read-only parameters are never written
                            ' through the type loop, though they still count as found.
                            If TypeParameter.Definition.Name.ToLower <> WorksetParamName.ToLower And Not TypeParameter.IsReadOnly Then
                                Select Case TypeParameter.StorageType
                                    Case StorageType.Double
                                        Try
                                            ' A blank value is skipped only when the parameter has
                                            ' no value yet; otherwise the blank goes to
                                            ' RegionalConvertToDBLFromText. The parsed number is
                                            ' in display units, and ConvertToInternalUnits maps it
                                            ' to internal units. Example: 1200 for a millimetre
                                            ' parameter becomes 1200 / 304.8 = 3.937 feet. The
                                            ' write happens when the value differs or the
                                            ' parameter is unset.
                                            If ParamValueToSet = "" And Not TypeParameter.HasValue Then
                                                'value to write to is blank, abort
                                            Else
                                                Dim DoubleValue As Double
                                                Dim DoubleInput As Double = RegionalConvertToDBLFromText(ParamValueToSet)
                                                DoubleValue = UnitUtils.ConvertToInternalUnits(DoubleInput, TypeParameter.GetUnitTypeId)

                                                If TypeParameter.AsDouble <> DoubleValue Or Not TypeParameter.HasValue Then
                                                    TypeParameter.Set(DoubleValue)
                                                End If
                                            End If
                                        Catch ex As Exception
                                            ' Type errors replace ErrorToReport, so only the last
                                            ' failing type parameter is reported. Instance errors
                                            ' further down append instead.
                                            ErrorToReport = "Type parameter '" & TypeParameter.Definition.Name & "' could not be modified for one or more elements.  It may be protected (grayed out) or of a different input type." & vbCrLf & "    Expected input type is " & "Double" & "."
                                        End Try
                                    Case StorageType.ElementId
                                        Try
                                            Dim NewElemID As ElementId
                                            ' Localized labels of the ElementId parameters whose
                                            ' values are given as element names rather than
                                            ' numeric ids.
                                            Dim ReferenceLevelString As String = LabelUtils.GetLabelFor(BuiltInParameter.INSTANCE_REFERENCE_LEVEL_PARAM)
                                            Dim ScheduleLevelString As String = LabelUtils.GetLabelFor(BuiltInParameter.SCHEDULE_LEVEL_PARAM)
                                            Dim StartLevelString As String = LabelUtils.GetLabelFor(BuiltInParameter.RBS_START_LEVEL_PARAM)
                                            Dim BaseLevelString As String = LabelUtils.GetLabelFor(BuiltInParameter.FAMILY_BASE_LEVEL_PARAM)
                                            Dim BaseConstraintString As String = LabelUtils.GetLabelFor(BuiltInParameter.WALL_BASE_CONSTRAINT)
                                            Dim TopConstraintString As String = LabelUtils.GetLabelFor(BuiltInParameter.WALL_HEIGHT_TYPE)
                                            Dim TopLevelString As String = LabelUtils.GetLabelFor(BuiltInParameter.FAMILY_TOP_LEVEL_PARAM)
                                            Dim PhaseCreatedString As String = LabelUtils.GetLabelFor(BuiltInParameter.PHASE_CREATED)
                                            Dim ScopeBoxString As String = LabelUtils.GetLabelFor(BuiltInParameter.VIEWER_VOLUME_OF_INTEREST_CROP)
                                            Dim ScheduleTemplateString As String = LabelUtils.GetLabelFor(BuiltInParameter.VIEW_TEMPLATE_FOR_SCHEDULE)
                                            Dim ViewTemplateString As String = LabelUtils.GetLabelFor(BuiltInParameter.VIEW_TEMPLATE)

                                            ' The English word stays in place when the underlay
                                            ' label cannot be fetched. That failure is caught here
                                            ' so the rest of the write still runs.
                                            Dim UnderlayString As String = "Underlay"
                                            Try
                                                UnderlayString = LabelUtils.GetLabelFor(BuiltInParameter.VIEW_UNDERLAY_BOTTOM_ID)
                                            Catch ex As Exception
                                                Dim testerror As String = ""
                                            End Try

                                            Dim DistributionSystemString As String = LabelUtils.GetLabelFor(BuiltInParameter.RBS_FAMILY_CONTENT_DISTRIBUTION_SYSTEM)
                                            Dim SecondaryDistributionSystemString As String = LabelUtils.GetLabelFor(BuiltInParameter.RBS_FAMILY_CONTENT_SECONDARY_DISTRIBSYS)
                                            Dim LoadClassificationString As String = LabelUtils.GetLabelFor(BuiltInParameter.RBS_ELEC_LOAD_CLASSIFICATION)
                                            Dim PhaseString As String = LabelUtils.GetLabelFor(BuiltInParameter.VIEW_PHASE)
                                            Dim MaterialString As String = LabelUtils.GetLabelFor(BuiltInParameter.MATERIAL_ID_PARAM)

                                            ' "none", in any case, becomes -1, which builds the
                                            ' invalid ElementId and so clears the reference.
                                            If ParamValueToSet.ToLower = "none" Then
                                                ParamValueToSet = "-1"
                                            End If
                                            ' Parameters whose name equals one of the listed
                                            ' labels or English words, or contains load
                                            ' classification, phase or material, take the value as
                                            ' an element name. Any other ElementId parameter takes
                                            ' it as a numeric id.
                                            If ParamValueToSet = "-1" Then
                                                NewElemID = New ElementId(CInt(ParamValueToSet))
                                            ElseIf TypeParameter.Definition.Name.ToLower = "distribution system" Or
                                                TypeParameter.Definition.Name.ToLower = "secondary distribution system" Or
                                                TypeParameter.Definition.Name.ToLower = DistributionSystemString.ToLower Or
                                                TypeParameter.Definition.Name.ToLower = SecondaryDistributionSystemString.ToLower Or
                                                TypeParameter.Definition.Name.ToLower = "level" Or
                                                TypeParameter.Definition.Name.ToLower = "reference level" Or
                                                TypeParameter.Definition.Name.ToLower = "upper limit" Or
                                                TypeParameter.Definition.Name.ToLower = "base level" Or
                                                TypeParameter.Definition.Name.ToLower = "top level" Or
                                                TypeParameter.Definition.Name.ToLower = "base constraint" Or
                                                TypeParameter.Definition.Name.ToLower = "top constraint" Or
                                                TypeParameter.Definition.Name.ToLower = "schedule level" Or
                                                TypeParameter.Definition.Name.ToLower.Contains("load classification") Or
                                                TypeParameter.Definition.Name.ToLower.Contains("phase") Or
                                                TypeParameter.Definition.Name.ToLower = "phase demolished" Or
                                                TypeParameter.Definition.Name.ToLower = "scope box" Or
                                                TypeParameter.Definition.Name.ToLower = "target view" Or
                                                TypeParameter.Definition.Name.ToLower = "view template" Or
                                                TypeParameter.Definition.Name.ToLower = "underlay" Or
                                                TypeParameter.Definition.Name.ToLower.Contains("material") Or
                                                TypeParameter.Definition.Name.ToLower = DistributionSystemString.ToLower Or
                                                TypeParameter.Definition.Name.ToLower = SecondaryDistributionSystemString.ToLower Or
                                                TypeParameter.Definition.Name.ToLower = ReferenceLevelString.ToLower Or
                                                TypeParameter.Definition.Name.ToLower = ScheduleLevelString.ToLower Or
                                                TypeParameter.Definition.Name.ToLower = StartLevelString.ToLower Or
                                                TypeParameter.Definition.Name.ToLower = BaseLevelString.ToLower Or
                                                TypeParameter.Definition.Name.ToLower = BaseConstraintString.ToLower Or
                                                TypeParameter.Definition.Name.ToLower = TopConstraintString.ToLower Or
                                                TypeParameter.Definition.Name.ToLower = TopLevelString.ToLower Or
                                                TypeParameter.Definition.Name.ToLower.Contains(LoadClassificationString.ToLower) Or
                                                TypeParameter.Definition.Name.ToLower.Contains(PhaseString.ToLower) Or
                                                TypeParameter.Definition.Name.ToLower = PhaseCreatedString.ToLower Or
                                                TypeParameter.Definition.Name.ToLower = ScopeBoxString.ToLower Or
                                                TypeParameter.Definition.Name.ToLower = ScheduleTemplateString.ToLower Or
                                                TypeParameter.Definition.Name.ToLower = ViewTemplateString.ToLower Or
                                                TypeParameter.Definition.Name.ToLower = UnderlayString.ToLower Or
                                                TypeParameter.Definition.Name.ToLower.Contains(MaterialString.ToLower) Then

                                                ' The category searched follows the parameter name,
                                                ' tested in this order: level-like names and
                                                ' underlay use Levels, then material, load
                                                ' classification, phase, scope box, view template or
                                                ' target view, then distribution system, and
                                                ' anything left uses Levels. Order matters: "phase
                                                ' demolished" contains "phase" and so searches
                                                ' Phases. Example: "Base Constraint" with value
                                                ' "level 2" finds the first level named Level 2,
                                                ' ignoring case.
                                                Dim fcollector2 As New FilteredElementCollector(MyDoc)
                                                Dim MyFirstViewFam As ICollection(Of Element)
                                                Dim tempfilter As ElementCategoryFilter
                                                If TypeParameter.Definition.Name.ToLower = "level" Or
                                                    TypeParameter.Definition.Name.ToLower = "reference level" Or
                                                    TypeParameter.Definition.Name.ToLower = "upper limit" Or
                                                    TypeParameter.Definition.Name.ToLower = "base level" Or
                                                    TypeParameter.Definition.Name.ToLower = "top level" Or
                                                    TypeParameter.Definition.Name.ToLower = "base constraint" Or
                                                    TypeParameter.Definition.Name.ToLower = "top constraint" Or
                                                    TypeParameter.Definition.Name.ToLower = "schedule level" Or
                                                    TypeParameter.Definition.Name.ToLower = "underlay" Or
                                                    TypeParameter.Definition.Name.ToLower = ReferenceLevelString.ToLower Or
                                                    TypeParameter.Definition.Name.ToLower = ScheduleLevelString.ToLower Or
                                                    TypeParameter.Definition.Name.ToLower = StartLevelString.ToLower Or
                                                    TypeParameter.Definition.Name.ToLower = BaseLevelString.ToLower Or
                                                    TypeParameter.Definition.Name.ToLower = BaseConstraintString.ToLower Or
                                                    TypeParameter.Definition.Name.ToLower = TopConstraintString.ToLower Or
                                                    TypeParameter.Definition.Name.ToLower = TopLevelString.ToLower Or
                                                    TypeParameter.Definition.Name.ToLower = UnderlayString.ToLower Then
                                                    tempfilter = New ElementCategoryFilter(BuiltInCategory.OST_Levels)
                                                ElseIf TypeParameter.Definition.Name.ToLower.Contains("material") Or TypeParameter.Definition.Name.ToLower.Contains(MaterialString.ToLower) Then
                                                    tempfilter = New ElementCategoryFilter(BuiltInCategory.OST_Materials)
                                                ElseIf TypeParameter.Definition.Name.ToLower.Contains("load classification") Or TypeParameter.Definition.Name.ToLower.Contains(LoadClassificationString.ToLower) Then
                                                    tempfilter = New ElementCategoryFilter(BuiltInCategory.OST_ElectricalLoadClassifications)
                                                ElseIf TypeParameter.Definition.Name.ToLower.Contains("phase") Or TypeParameter.Definition.Name.ToLower.Contains(PhaseString.ToLower) Then
                                                    tempfilter = New ElementCategoryFilter(BuiltInCategory.OST_Phases)
                                                ElseIf TypeParameter.Definition.Name.ToLower = "scope box" Or TypeParameter.Definition.Name.ToLower = ScopeBoxString.ToLower Then
                                                    tempfilter = New ElementCategoryFilter(BuiltInCategory.OST_VolumeOfInterest)
                                                ElseIf TypeParameter.Definition.Name.ToLower = "view template" Or TypeParameter.Definition.Name.ToLower = "target view" Or
                                                    TypeParameter.Definition.Name.ToLower = ViewTemplateString.ToLower Or TypeParameter.Definition.Name.ToLower = ScheduleTemplateString.ToLower Then
                                                    tempfilter = New ElementCategoryFilter(BuiltInCategory.OST_Views)
                                                ElseIf TypeParameter.Definition.Name.ToLower = "distribution system" Or
                                                    TypeParameter.Definition.Name.ToLower = "secondary distribution system" Or
                                                    TypeParameter.Definition.Name.ToLower = DistributionSystemString.ToLower Or
                                                    TypeParameter.Definition.Name.ToLower = SecondaryDistributionSystemString.ToLower Then
                                                    tempfilter = New ElementCategoryFilter(BuiltInCategory.OST_ElecDistributionSys)
                                                Else
                                                    tempfilter = New ElementCategoryFilter(BuiltInCategory.OST_Levels)
                                                End If
                                                MyFirstViewFam = fcollector2.WherePasses(tempfilter).ToElements
                                                For Each ViewFam As Autodesk.Revit.DB.Element In MyFirstViewFam
                                                    ' The first element whose name matches ignoring case
                                                    ' is used. With no match, NewElemID stays unassigned
                                                    ' when Set is called.
                                                    If ViewFam.Name.ToLower = ParamValueToSet.ToLower Then
                                                        NewElemID = ViewFam.Id
                                                        Exit For
                                                    End If
                                                Next
                                            Else 'Writing by ElementID from Excel
                                                'This is here to clean the input value
                                                If ParamValueToSet.Contains("ID:[") Then
                                                    ' Values copied from an "ID:[n]" display form are
                                                    ' cut down to the text between "[" and the first
                                                    ' "]". For "ID:[12345]", "]" is at index 9, so
                                                    ' Substring(4, 5) gives "12345". This cut expects
                                                    ' the prefix at the very start of the text.
                                                    Dim testvalA As Integer = 4
                                                    Dim testvalB As Integer = ParamValueToSet.IndexOf("]")
                                                    ParamValueToSet = ParamValueToSet.Substring(testvalA, testvalB - 4)
                                                End If
                                                ' CInt throws on text that is not an integer, which
                                                ' ends in the ElementId error message.
                                                NewElemID = New ElementId(CInt(ParamValueToSet))
                                            End If
                                            ' Unlike the other storage types, the ElementId is set
                                            ' without comparing it to the current value.
                                            TypeParameter.Set(NewElemID)
                                        Catch ex As Exception
                                            ErrorToReport = "Type parameter '" & TypeParameter.Definition.Name & "' could not be modified for one or more elements.  It may be protected (grayed out) or of a different input type." & vbCrLf & "    Expected input type is " & "ElementId" & "."
                                        End Try
                                    Case StorageType.Integer
                                        Try
                                            ' Blank integers are skipped, and an unset parameter
                                            ' or a different integer is written. CInt rounds "2.5"
                                            ' to the nearest even integer, 2, and throws on text
                                            ' that is not numeric.
                                            If ParamValueToSet = "" Then
                                                'value to write to is blank, abort
                                            ElseIf Not TypeParameter.HasValue And ParamValueToSet <> "" Then
                                                TypeParameter.Set(CInt(ParamValueToSet))
                                            ElseIf TypeParameter.AsInteger <> CInt(ParamValueToSet) Then
                                                TypeParameter.Set(CInt(ParamValueToSet))
                                            End If
                                        Catch ex As Exception
                                            ErrorToReport = "Type parameter '" & TypeParameter.Definition.Name & "' could not be modified for one or more elements.  It may be protected (grayed out) or of a different input type." & vbCrLf & "    Expected input type is " & "Integer" & "."
                                        End Try
                                    Case StorageType.None
                                        Try
                                            ' StorageType.None and String both compare the current
                                            ' AsString with the value and write only when they
                                            ' differ.
                                            If TypeParameter.AsString <> ParamValueToSet Then
                                                TypeParameter.Set(ParamValueToSet)
                                            End If
                                        Catch ex As Exception
                                            ErrorToReport = "Type parameter '" & TypeParameter.Definition.Name & "' could not be modified for one or more elements.  It may be protected (grayed out) or of a different input type." & vbCrLf & "    Expected input type is " & "None" & "."
                                        End Try
                                    Case StorageType.String
                                        Try
                                            If TypeParameter.AsString <> ParamValueToSet Then
                                                TypeParameter.Set(ParamValueToSet)
                                            End If
                                        Catch ex As Exception
                                            ErrorToReport = "Type parameter '" & TypeParameter.Definition.Name & "' could not be modified for one or more elements.  It may be protected (grayed out) or of a different input type." & vbCrLf & "    Expected input type is " & "String" & "."
                                        End Try
                                End Select
                            End If
                        End If
                    End While
                End If
            End If
            ' CheckedView is true for any view, sheets included because ViewSheet is a View, and
            ' CheckedViewSheet is true only for sheets. "View and not sheet" therefore singles out
            ' ordinary views, for which sheet number and sheet name get special handling.
            If TypeInstanceOrBoth = "Instance" Or TypeInstanceOrBoth = "Both" Then
                Dim CheckedView As Boolean
                Dim InstanceViewElement As View = TryCast(currentElement, View)
                If InstanceViewElement IsNot Nothing Then
                    CheckedView = True
                End If

                Dim CheckedViewSheet As Boolean
                Dim InstanceViewSheetElement As ViewSheet = TryCast(currentElement, ViewSheet)
                If InstanceViewSheetElement IsNot Nothing Then
                    CheckedViewSheet = True
                End If

                Dim FindValueString As String = ParamValueToSet
                ' The instance enumerator is taken here but walked only after the circuit blocks
                ' below.
                Dim InstanceIterator As ParameterSetIterator = currentElement.Parameters.GetEnumerator

                ' For spare or space circuits, the circuit name goes to LoadName and the method
                ' returns at once with an empty string, success or not. For a device, the
                ' late-bound getElectricalSystems result is scanned. The first circuit whose base
                ' equipment is another element gets the name, passing over circuits this element
                ' itself supplies. A failure on one circuit is discarded and the next is tried.
                If ParamNameToSet.ToLower = "circuit." & LabelUtils.GetLabelFor(BuiltInParameter.RBS_ELEC_CIRCUIT_NAME).ToLower Then
                    Dim ElectricalSystemComponent As ElectricalSystem = TryCast(currentElement, ElectricalSystem)
                    If ElectricalSystemComponent IsNot Nothing Then
                        If ElectricalSystemComponent.CircuitType = CircuitType.Spare Or ElectricalSystemComponent.CircuitType = CircuitType.Space Then
                            Try
                                ElectricalSystemComponent.LoadName = ParamValueToSet
                            Catch ex As Exception

                            End Try
                            Return ""
                        End If
                    End If
                    Dim FamilyInstanceComponent As FamilyInstance = TryCast(currentElement, FamilyInstance)
                    If FamilyInstanceComponent IsNot Nothing Then
                        Dim MEPModelObject As Object = FamilyInstanceComponent.MEPModel
                        If MEPModelObject IsNot Nothing Then
                            Dim ElectricalSystemsAssoc As Object = MEPModelObject.getElectricalSystems()
                            If ElectricalSystemsAssoc IsNot Nothing Then
                                For Each ElectricalSystemLoop As ElectricalSystem In ElectricalSystemsAssoc
                                    Try
                                        If ElectricalSystemLoop.BaseEquipment IsNot Nothing Then
                                            If ElectricalSystemLoop.BaseEquipment.Id <> FamilyInstanceComponent.Id Then
                                                ElectricalSystemLoop.LoadName = ParamValueToSet
                                                InstanceFound = True
                                                Exit For
                                            End If
                                        End If
                                    Catch ex As Exception

                                    End Try
                                Next
                            End If
                        End If
                    End If
                End If

                ' Circuit rating follows the same device rule as the circuit name, and an
                ' electrical system element is written directly. Rating receives the text
                ' converted implicitly to Double. InstanceFound is set only when a write was
                ' reached.
                If ParamNameToSet.ToLower = "circuit." & LabelUtils.GetLabelFor(BuiltInParameter.RBS_ELEC_CIRCUIT_RATING_PARAM).ToLower Then
                    Dim FamilyInstanceComponent As FamilyInstance = TryCast(currentElement, FamilyInstance)
                    If FamilyInstanceComponent IsNot Nothing Then
                        Dim MEPModelObject As Object = FamilyInstanceComponent.MEPModel
                        If MEPModelObject IsNot Nothing Then
                            Dim ElectricalSystemsAssoc As Object = MEPModelObject.getElectricalSystems()
                            If ElectricalSystemsAssoc IsNot Nothing Then
                                For Each ElectricalSystemLoop As ElectricalSystem In ElectricalSystemsAssoc
                                    Try
                                        If ElectricalSystemLoop.BaseEquipment IsNot Nothing Then
                                            If ElectricalSystemLoop.BaseEquipment.Id <> FamilyInstanceComponent.Id Then
                                                ElectricalSystemLoop.Rating = ParamValueToSet
                                                InstanceFound = True
                                                Exit For
                                            End If
                                        End If
                                    Catch ex As Exception

                                    End Try
                                Next
                            End If
                        End If
                    Else
                        Dim ElectricalSystemComponent As ElectricalSystem = TryCast(currentElement, ElectricalSystem)
                        If ElectricalSystemComponent IsNot Nothing Then
                            ElectricalSystemComponent.Rating = ParamValueToSet
                            InstanceFound = True
                        End If
                    End If
                End If
                ' Frame uses the same device and electrical system handling as the rating.
                If ParamNameToSet.ToLower = "circuit." & LabelUtils.GetLabelFor(BuiltInParameter.RBS_ELEC_CIRCUIT_FRAME_PARAM).ToLower Then
                    Dim FamilyInstanceComponent As FamilyInstance = TryCast(currentElement, FamilyInstance)
                    If FamilyInstanceComponent IsNot Nothing Then
                        Dim MEPModelObject As Object = FamilyInstanceComponent.MEPModel
                        If MEPModelObject IsNot Nothing Then
                            Dim ElectricalSystemsAssoc As Object = MEPModelObject.getElectricalSystems()
                            If ElectricalSystemsAssoc IsNot Nothing Then
                                For Each ElectricalSystemLoop As ElectricalSystem In ElectricalSystemsAssoc
                                    Try
                                        If ElectricalSystemLoop.BaseEquipment IsNot Nothing Then
                                            If ElectricalSystemLoop.BaseEquipment.Id <> FamilyInstanceComponent.Id Then
                                                ElectricalSystemLoop.Frame = ParamValueToSet
                                                InstanceFound = True
                                                Exit For
                                            End If
                                        End If
                                    Catch ex As Exception

                                    End Try
                                Next
                            End If
                        End If
                    Else
                        Dim ElectricalSystemComponent As ElectricalSystem = TryCast(currentElement, ElectricalSystem)
                        If ElectricalSystemComponent IsNot Nothing Then
                            ElectricalSystemComponent.Frame = ParamValueToSet
                            InstanceFound = True
                        End If
                    End If
                End If

                ' The constant is compared with the upper-cased requested name, so the English
                ' text "sheet number" in any case matches alongside the localized label.
                Dim SheetNameString As String = LabelUtils.GetLabelFor(BuiltInParameter.VIEWPORT_SHEET_NAME)
                Const SHEET_NUMBER_String As String = "SHEET NUMBER" 'This String is presented in English as the field name, will not change if translated

                While InstanceIterator.MoveNext
                    Dim InstanceParameter As Parameter = InstanceIterator.Current
                    ' A parameter matches in one of two ways. With exact matching, its name must
                    ' equal the request, its Id must be neither of the two excluded values, and it
                    ' must be writable, unless it is the sheet number or sheet name of an ordinary
                    ' view. With exact matching off, any parameter whose name contains the request
                    ' ignoring case matches, and each match is written in turn.
                    If ((Not InstanceParameter.IsReadOnly Or ((UCase(ParamNameToSet) = SHEET_NUMBER_String Or ParamNameToSet = SheetNumberString Or ParamNameToSet = SheetNameString) And CheckedView And Not CheckedViewSheet)) _
                        And (InstanceParameter.Id.ToString <> "-1006601" And InstanceParameter.Id.ToString <> "-1007101" And ExactNameMatch And InstanceParameter.Definition.Name = ParamNameToSet)) _
                        Or (Not ExactNameMatch And InStr(UCase(InstanceParameter.Definition.Name), UCase(ParamNameToSet))) Then
                        InstanceFound = True
                        ' Find/replace behaves as in the type loop: an empty search ends the loop,
                        ' and a parameter lacking the search text is skipped.
                        If CheckBox_FindReplace.Checked Then
                            If FindValueString = "" Then
                                'value to search for is blank, abort
                                Exit While
                            End If
                            Dim existingParamValue As String = ReturnParameterValue(InstanceParameter, MyDoc, False) 'get the existing value
                            If InStr(UCase(existingParamValue), UCase(FindValueString)) Then
                                ParamValueToSet = Replace(existingParamValue, FindValueString, TextBox_replace.Text, 1, -1, CompareMethod.Text)
                            Else
                                Continue While 'value to search for was not found, abort
                            End If
                        End If
                        Select Case InstanceParameter.StorageType
                            Case StorageType.Double
                                Try
                                    ' Same blank rule and unit conversion as for type doubles, so
                                    ' a millimetre value of 1200 is stored as about 3.937 feet.
                                    If ParamValueToSet = "" And Not InstanceParameter.HasValue Then
                                        'value to write to is blank, abort
                                    Else
                                        Dim DoubleValue As Double
                                        Dim DoubleInput As Double = RegionalConvertToDBLFromText(ParamValueToSet)
                                        DoubleValue = UnitUtils.ConvertToInternalUnits(Val(DoubleInput), InstanceParameter.GetUnitTypeId)

                                        If InstanceParameter.AsDouble <> DoubleValue Or Not InstanceParameter.HasValue Then
                                            InstanceParameter.Set(DoubleValue)
                                        End If
                                    End If
                                Catch ex As Exception
                                    ' Instance errors are appended on new lines, so every failing
                                    ' parameter keeps its own message.
                                    If ErrorToReport <> "" Then ErrorToReport = ErrorToReport & vbCrLf
                                    ErrorToReport = ErrorToReport & "'" & InstanceParameter.Definition.Name & "' could not be modified for one or more elements.  It may be protected (grayed out) or of a different input type." & vbCrLf & "    Expected input type is " & "Double" & "."
                                End Try
                            Case StorageType.ElementId
                                Try
                                    Dim NewElemID As ElementId
                                    Dim ReferenceLevelString As String = LabelUtils.GetLabelFor(BuiltInParameter.INSTANCE_REFERENCE_LEVEL_PARAM)
                                    Dim ScheduleLevelString As String = LabelUtils.GetLabelFor(BuiltInParameter.SCHEDULE_LEVEL_PARAM)
                                    Dim StartLevelString As String = LabelUtils.GetLabelFor(BuiltInParameter.RBS_START_LEVEL_PARAM)
                                    Dim BaseLevelString As String = LabelUtils.GetLabelFor(BuiltInParameter.FAMILY_BASE_LEVEL_PARAM)
                                    Dim BaseConstraintString As String = LabelUtils.GetLabelFor(BuiltInParameter.WALL_BASE_CONSTRAINT)
                                    Dim TopConstraintString As String = LabelUtils.GetLabelFor(BuiltInParameter.WALL_HEIGHT_TYPE)
                                    Dim TopLevelString As String = LabelUtils.GetLabelFor(BuiltInParameter.FAMILY_TOP_LEVEL_PARAM)
                                    Dim PhaseCreatedString As String = LabelUtils.GetLabelFor(BuiltInParameter.PHASE_CREATED)
                                    Dim ScopeBoxString As String = LabelUtils.GetLabelFor(BuiltInParameter.VIEWER_VOLUME_OF_INTEREST_CROP)
                                    Dim ScheduleTemplateString As String = LabelUtils.GetLabelFor(BuiltInParameter.VIEW_TEMPLATE_FOR_SCHEDULE)
                                    Dim ViewTemplateString As String = LabelUtils.GetLabelFor(BuiltInParameter.VIEW_TEMPLATE)

                                    Dim UnderlayString As String = "Underlay"
                                    Try
                                        UnderlayString = LabelUtils.GetLabelFor(BuiltInParameter.VIEW_UNDERLAY_BOTTOM_ID)
                                    Catch ex As Exception
                                        Dim testerror As String = ""
                                    End Try

                                    Dim DistributionSystemString As String = LabelUtils.GetLabelFor(BuiltInParameter.RBS_FAMILY_CONTENT_DISTRIBUTION_SYSTEM)
                                    Dim SecondaryDistributionSystemString As String = LabelUtils.GetLabelFor(BuiltInParameter.RBS_FAMILY_CONTENT_SECONDARY_DISTRIBSYS)
                                    ' The instance list adds phase filter and system type to the
                                    ' type list's names.
                                    Dim PhaseFilterString As String = LabelUtils.GetLabelFor(BuiltInParameter.VIEW_PHASE_FILTER)
                                    Dim LoadClassificationString As String = LabelUtils.GetLabelFor(BuiltInParameter.RBS_ELEC_LOAD_CLASSIFICATION)
                                    Dim PhaseString As String = LabelUtils.GetLabelFor(BuiltInParameter.VIEW_PHASE)
                                    Dim MaterialString As String = LabelUtils.GetLabelFor(BuiltInParameter.MATERIAL_ID_PARAM)
                                    Dim SystemTypeString As String = LabelUtils.GetLabelFor(BuiltInParameter.RBS_DUCT_PIPE_SYSTEM_TYPE_PARAM)

                                    If ParamValueToSet.ToLower = "none" Then
                                        ParamValueToSet = "-1"
                                    End If
                                    If ParamValueToSet = "-1" Then
                                        NewElemID = New ElementId(CInt(ParamValueToSet))
                                    ElseIf InstanceParameter.Definition.Name.ToLower = "distribution system" Or
                                        InstanceParameter.Definition.Name.ToLower = "secondary distribution system" Or
                                        InstanceParameter.Definition.Name.ToLower = "level" Or
                                        InstanceParameter.Definition.Name.ToLower = "reference level" Or
                                        InstanceParameter.Definition.Name.ToLower = "upper limit" Or
                                        InstanceParameter.Definition.Name.ToLower = "base level" Or
                                        InstanceParameter.Definition.Name.ToLower = "top level" Or
                                        InstanceParameter.Definition.Name.ToLower = "base constraint" Or
                                        InstanceParameter.Definition.Name.ToLower = "top constraint" Or
                                        InstanceParameter.Definition.Name.ToLower = "schedule level" Or
                                        InstanceParameter.Definition.Name.ToLower.Contains("load classification") Or
                                        InstanceParameter.Definition.Name.ToLower.Contains("phase") Or
                                        InstanceParameter.Definition.Name.ToLower = "phase demolished" Or
                                        InstanceParameter.Definition.Name.ToLower = "scope box" Or
                                        InstanceParameter.Definition.Name.ToLower = "target view" Or
                                        InstanceParameter.Definition.Name.ToLower = "view template" Or
                                        InstanceParameter.Definition.Name.ToLower = "underlay" Or
                                        InstanceParameter.Definition.Name.ToLower.Contains("material") Or
                                        InstanceParameter.Definition.Name.ToLower = SystemTypeString.ToLower Or
                                        InstanceParameter.Definition.Name.ToLower = PhaseFilterString.ToLower Or
                                        InstanceParameter.Definition.Name.ToLower = DistributionSystemString.ToLower Or
                                        InstanceParameter.Definition.Name.ToLower = SecondaryDistributionSystemString.ToLower Or
                                        InstanceParameter.Definition.Name.ToLower = ReferenceLevelString.ToLower Or
                                        InstanceParameter.Definition.Name.ToLower = ScheduleLevelString.ToLower Or
                                        InstanceParameter.Definition.Name.ToLower = StartLevelString.ToLower Or
                                        InstanceParameter.Definition.Name.ToLower = BaseLevelString.ToLower Or
                                        InstanceParameter.Definition.Name.ToLower = BaseConstraintString.ToLower Or
                                        InstanceParameter.Definition.Name.ToLower = TopConstraintString.ToLower Or
                                        InstanceParameter.Definition.Name.ToLower = TopLevelString.ToLower Or
                                        InstanceParameter.Definition.Name.ToLower.Contains(LoadClassificationString.ToLower) Or
                                        InstanceParameter.Definition.Name.ToLower.Contains(PhaseString.ToLower) Or
                                        InstanceParameter.Definition.Name.ToLower = PhaseCreatedString.ToLower Or
                                        InstanceParameter.Definition.Name.ToLower = ScopeBoxString.ToLower Or
                                        InstanceParameter.Definition.Name.ToLower = ScheduleTemplateString.ToLower Or
                                        InstanceParameter.Definition.Name.ToLower = ViewTemplateString.ToLower Or
                                        InstanceParameter.Definition.Name.ToLower = UnderlayString.ToLower Or
                                        InstanceParameter.Definition.Name.ToLower.Contains(MaterialString.ToLower) Then
                                        ' Phase filter and system type are tested first, so they
                                        ' use their own collectors even if their names would also
                                        ' pass a later test such as the "phase" containment. Phase
                                        ' filters are collected by class; system types come from
                                        ' both the duct system and piping system categories.
                                        Dim fcollector2 As New FilteredElementCollector(MyDoc)
                                        Dim MyFirstViewFam As ICollection(Of Element)
                                        If InstanceParameter.Definition.Name.ToLower = PhaseFilterString.ToLower Then
                                            Dim tempfilter As New ElementClassFilter(GetType(PhaseFilter), False)
                                            MyFirstViewFam = fcollector2.WherePasses(tempfilter).ToElements
                                        ElseIf InstanceParameter.Definition.Name.ToLower = SystemTypeString.ToLower Then
                                            Dim tempfilter As New LogicalOrFilter(New ElementCategoryFilter(BuiltInCategory.OST_DuctSystem), New ElementCategoryFilter(BuiltInCategory.OST_PipingSystem))
                                            MyFirstViewFam = fcollector2.WherePasses(tempfilter).ToElements
                                        Else
                                            Dim tempfilter As ElementCategoryFilter
                                            If InstanceParameter.Definition.Name.ToLower = "level" Or
                                                    InstanceParameter.Definition.Name.ToLower = "reference level" Or
                                                    InstanceParameter.Definition.Name.ToLower = "upper limit" Or
                                                    InstanceParameter.Definition.Name.ToLower = "base level" Or
                                                    InstanceParameter.Definition.Name.ToLower = "top level" Or
                                                    InstanceParameter.Definition.Name.ToLower = "base constraint" Or
                                                    InstanceParameter.Definition.Name.ToLower = "top constraint" Or
                                                    InstanceParameter.Definition.Name.ToLower = "schedule level" Or
                                                    InstanceParameter.Definition.Name.ToLower = "underlay" Or
                                                    InstanceParameter.Definition.Name.ToLower = ReferenceLevelString.ToLower Or
                                                    InstanceParameter.Definition.Name.ToLower = ScheduleLevelString.ToLower Or
                                                    InstanceParameter.Definition.Name.ToLower = StartLevelString.ToLower Or
                                                    InstanceParameter.Definition.Name.ToLower = BaseLevelString.ToLower Or
                                                    InstanceParameter.Definition.Name.ToLower = BaseConstraintString.ToLower Or
                                                    InstanceParameter.Definition.Name.ToLower = TopConstraintString.ToLower Or
                                                    InstanceParameter.Definition.Name.ToLower = TopLevelString.ToLower Or
                                                    InstanceParameter.Definition.Name.ToLower = UnderlayString.ToLower Then
                                                tempfilter = New ElementCategoryFilter(BuiltInCategory.OST_Levels)
                                            ElseIf InstanceParameter.Definition.Name.ToLower.Contains("material") Or InstanceParameter.Definition.Name.ToLower.Contains(MaterialString.ToLower) Then
                                                tempfilter = New ElementCategoryFilter(BuiltInCategory.OST_Materials)
                                            ElseIf InstanceParameter.Definition.Name.ToLower.Contains("load classification") Or InstanceParameter.Definition.Name.ToLower.Contains(LoadClassificationString.ToLower) Then
                                                tempfilter = New ElementCategoryFilter(BuiltInCategory.OST_ElectricalLoadClassifications)
                                            ElseIf InstanceParameter.Definition.Name.ToLower.Contains("phase") Or InstanceParameter.Definition.Name.ToLower.Contains(PhaseString.ToLower) Then
                                                tempfilter = New ElementCategoryFilter(BuiltInCategory.OST_Phases)
                                            ElseIf InstanceParameter.Definition.Name.ToLower = "scope box" Or InstanceParameter.Definition.Name.ToLower = ScopeBoxString.ToLower Then
                                                tempfilter = New ElementCategoryFilter(BuiltInCategory.OST_VolumeOfInterest)
                                            ElseIf InstanceParameter.Definition.Name.ToLower = "view template" Or InstanceParameter.Definition.Name.ToLower = "target view" Or
                                                    InstanceParameter.Definition.Name.ToLower = ViewTemplateString.ToLower Or InstanceParameter.Definition.Name.ToLower = ScheduleTemplateString.ToLower Then
                                                tempfilter = New ElementCategoryFilter(BuiltInCategory.OST_Views)
                                            ElseIf InstanceParameter.Definition.Name.ToLower = "distribution system" Or InstanceParameter.Definition.Name.ToLower = "secondary distribution system" Or
                                                    InstanceParameter.Definition.Name.ToLower = DistributionSystemString.ToLower Or InstanceParameter.Definition.Name.ToLower = SecondaryDistributionSystemString.ToLower Then
                                                tempfilter = New ElementCategoryFilter(BuiltInCategory.OST_ElecDistributionSys)
                                            Else
                                                ' As for type parameters, any name not caught above
                                                ' falls back to Levels.
                                                tempfilter = New ElementCategoryFilter(BuiltInCategory.OST_Levels)
                                            End If
                                            MyFirstViewFam = fcollector2.WherePasses(tempfilter).ToElements
                                        End If

                                        ' The first element whose name matches ignoring case wins;
                                        ' with no match, NewElemID stays unassigned.
                                        For Each ViewFam As Autodesk.Revit.DB.Element In MyFirstViewFam
                                            If ViewFam.Name.ToLower = ParamValueToSet.ToLower Then
                                                NewElemID = ViewFam.Id
                                                Exit For
                                            End If
                                        Next
                                    Else
                                        'This is here to clean the input value
                                        If ParamValueToSet.Contains("ID:[") Then
                                            Dim testvalA As Integer = 4
                                            Dim testvalB As Integer = ParamValueToSet.IndexOf("]")
                                            ParamValueToSet = ParamValueToSet.Substring(testvalA, testvalB - 4)
                                        End If
                                        NewElemID = New ElementId(CInt(ParamValueToSet))
                                    End If
                                    ' Set without comparing to the current id, as for type
                                    ' parameters.
                                    InstanceParameter.Set(NewElemID)
                                Catch ex As Exception
                                    If ErrorToReport <> "" Then ErrorToReport = ErrorToReport & vbCrLf
                                    ErrorToReport = ErrorToReport & "'" & InstanceParameter.Definition.Name & "' could not be modified for one or more elements.  It may be protected (grayed out) or of a different input type." & vbCrLf & "    Expected input type is " & "ElementId" & "."
                                End Try
                            Case StorageType.Integer
                                ' Blank integer values are skipped before any conversion.
                                If ParamValueToSet = "" Then
                                    'value to write to is blank, abort
                                Else
                                    Try
                                        ' A few integer parameters accept display words, compared
                                        ' ignoring case, which are turned into the integers the
                                        ' code writes. Example: discipline "Plumbing" becomes
                                        ' "16", and detail level "Fine" becomes "3". Unlisted
                                        ' words stay as text and make CInt throw into the Integer
                                        ' message.
                                        If InstanceParameter.Definition.Name.ToLower = "discipline" Then
                                            If ParamValueToSet.ToLower = "architectural" Then
                                                ParamValueToSet = "1"
                                            ElseIf ParamValueToSet.ToLower = "structural" Then
                                                ParamValueToSet = "2"
                                            ElseIf ParamValueToSet.ToLower = "mechanical" Then
                                                ParamValueToSet = "4"
                                            ElseIf ParamValueToSet.ToLower = "electrical" Then
                                                ParamValueToSet = "8"
                                            ElseIf ParamValueToSet.ToLower = "plumbing" Then
                                                ParamValueToSet = "16"
                                            ElseIf ParamValueToSet.ToLower = "coordination" Then
                                                ParamValueToSet = "4095"
                                            End If
                                        ElseIf InstanceParameter.Definition.Name.ToLower = "detail level" Then
                                            If ParamValueToSet.ToLower = "coarse" Then
                                                ParamValueToSet = "1"
                                            ElseIf ParamValueToSet.ToLower = "medium" Then
                                                ParamValueToSet = "2"
                                            ElseIf ParamValueToSet.ToLower = "fine" Then
                                                ParamValueToSet = "3"
                                            End If
                                        ElseIf InstanceParameter.Definition.Name.ToLower = "underlay orientation" Then
                                            If ParamValueToSet.ToLower = "plan" Then
                                                ParamValueToSet = "0"
                                            ElseIf ParamValueToSet.ToLower = "reflected ceiling plan" Then
                                                ParamValueToSet = "1"
                                            End If
                                        End If
                                        ' The workset parameter, found by its localized label,
                                        ' takes a workset name. Worksets are searched by kind in
                                        ' order (user, standard, view, other, family), each
                                        ' compared by name ignoring case. A match writes the
                                        ' workset's integer id when it differs, but a match among
                                        ' standard worksets only ends the search. A name matching
                                        ' no workset writes nothing and reports nothing.
                                        Dim BuiltInParamName As String = LabelUtils.GetLabelFor(BuiltInParameter.ELEM_PARTITION_PARAM)
                                        If InstanceParameter.Definition.Name.ToLower = BuiltInParamName.ToLower Then
                                            Dim foundit As Boolean = False
                                            Dim WorksetCollector As New FilteredWorksetCollector(MyDoc)
                                            WorksetCollector.OfKind(WorksetKind.UserWorkset)
                                            For Each currentworkset As Workset In WorksetCollector
                                                If currentworkset.Kind = WorksetKind.UserWorkset Then
                                                    If currentworkset.Name.ToLower = ParamValueToSet.ToLower Then
                                                        If InstanceParameter.AsInteger <> currentworkset.Id.IntegerValue Then
                                                            InstanceParameter.Set(currentworkset.Id.IntegerValue)
                                                        End If
                                                        foundit = True
                                                        Exit For
                                                    End If
                                                End If
                                            Next
                                            If Not foundit Then
                                                Dim WorksetCollector2 As New FilteredWorksetCollector(MyDoc)
                                                WorksetCollector2.OfKind(WorksetKind.StandardWorkset)
                                                For Each currentworkset As Workset In WorksetCollector2
                                                    If currentworkset.Kind = WorksetKind.StandardWorkset Then
                                                        If currentworkset.Name.ToLower = ParamValueToSet.ToLower Then
                                                            foundit = True
                                                            Exit For
                                                        End If
                                                    End If
                                                Next
                                            End If
                                            If Not foundit Then
                                                Dim WorksetCollector2 As New FilteredWorksetCollector(MyDoc)
                                                WorksetCollector2.OfKind(WorksetKind.ViewWorkset)
                                                For Each currentworkset As Workset In WorksetCollector2
                                                    If currentworkset.Kind = WorksetKind.ViewWorkset Then
                                                        If currentworkset.Name.ToLower = ParamValueToSet.ToLower Then
                                                            If InstanceParameter.AsInteger <> currentworkset.Id.IntegerValue Then
                                                                InstanceParameter.Set(currentworkset.Id.IntegerValue)
                                                            End If
                                                            foundit = True
                                                            Exit For
                                                        End If
                                                    End If
                                                Next
                                            End If
                                            If Not foundit Then
                                                Dim WorksetCollector2 As New FilteredWorksetCollector(MyDoc)
                                                WorksetCollector2.OfKind(WorksetKind.OtherWorkset)
                                                For Each currentworkset As Workset In WorksetCollector2
                                                    If currentworkset.Kind = WorksetKind.OtherWorkset Then
                                                        If currentworkset.Name.ToLower = ParamValueToSet.ToLower Then
                                                            If InstanceParameter.AsInteger <> currentworkset.Id.IntegerValue Then
                                                                InstanceParameter.Set(currentworkset.Id.IntegerValue)
                                                            End If
                                                            foundit = True
                                                            Exit For
                                                        End If
                                                    End If
                                                Next
                                            End If
                                            If Not foundit Then
                                                Dim WorksetCollector2 As New FilteredWorksetCollector(MyDoc)
                                                WorksetCollector2.OfKind(WorksetKind.FamilyWorkset)
                                                For Each currentworkset As Workset In WorksetCollector2
                                                    If currentworkset.Kind = WorksetKind.FamilyWorkset Then
                                                        If currentworkset.Name.ToLower = ParamValueToSet.ToLower Then
                                                            If InstanceParameter.AsInteger <> currentworkset.Id.IntegerValue Then
                                                                InstanceParameter.Set(currentworkset.Id.IntegerValue)
                                                            End If
                                                            foundit = True
                                                            Exit For
                                                        End If
                                                    End If
                                                Next
                                            End If

                                        Else
                                            ' Other integer parameters are written when unset or
                                            ' different. CInt on text that is not numeric throws
                                            ' into the Integer message.
                                            If Not InstanceParameter.HasValue And ParamValueToSet <> "" Then
                                                InstanceParameter.Set(CInt(ParamValueToSet))
                                            ElseIf InstanceParameter.AsInteger <> CInt(ParamValueToSet) Then
                                                InstanceParameter.Set(CInt(ParamValueToSet))
                                            End If

                                        End If
                                    Catch ex As Exception
                                        If ErrorToReport <> "" Then ErrorToReport = ErrorToReport & vbCrLf
                                        ErrorToReport = ErrorToReport & "'" & InstanceParameter.Definition.Name & "' could not be modified for one or more elements.  It may be protected (grayed out) or of a different input type." & vbCrLf & "    Expected input type is " & "Integer" & "."
                                    End Try
                                End If
                            Case StorageType.None
                                Try
                                    If InstanceParameter.AsString <> ParamValueToSet Then
                                        InstanceParameter.Set(ParamValueToSet)
                                    End If
                                Catch ex As Exception
                                    If ErrorToReport <> "" Then ErrorToReport = ErrorToReport & vbCrLf
                                    ErrorToReport = ErrorToReport & "'" & InstanceParameter.Definition.Name & "' could not be modified for one or more elements.  It may be protected (grayed out) or of a different input type." & vbCrLf & "    Expected input type is " & "None" & "."
                                End Try
                            Case StorageType.String
                                Try
                                    ' Sheet name on an ordinary view renames the sheet the view
                                    ' sits on. The view's own sheet name and sheet number identify
                                    ' that sheet.
                                    If ParamNameToSet = SheetNameString And CheckedView And Not CheckedViewSheet Then
                                        'Rename the sheet the view is placed on
                                        If InstanceViewElement IsNot Nothing Then
                                            Dim existingName As String = ""
                                            Dim SheetNameParam As Parameter = InstanceViewElement.Parameter(BuiltInParameter.VIEWPORT_SHEET_NAME)
                                            If SheetNameParam IsNot Nothing Then
                                                existingName = SheetNameParam.AsString
                                            End If
                                            If existingName <> ParamValueToSet Then
                                                Dim oldnumber As String = ""
                                                Dim ViewNumberParam As Parameter = InstanceViewElement.Parameter(BuiltInParameter.VIEWPORT_SHEET_NUMBER)
                                                If ViewNumberParam IsNot Nothing Then
                                                    oldnumber = ViewNumberParam.AsString
                                                End If
                                                ' An empty sheet number leaves everything unchanged,
                                                ' so only a view already placed on a sheet can
                                                ' rename it.
                                                If oldnumber <> "" Then
                                                    Dim MySheet As ViewSheet = Nothing
                                                    ' GlobalSheetElementResult is a form-level
                                                    ' collection of sheets. A sheet must match both the
                                                    ' old name and the old number, which separates
                                                    ' sheets that share a name.
                                                    For Each mysheetitem As Element In GlobalSheetElementResult
                                                        Dim newmysheet As ViewSheet = TryCast(mysheetitem, ViewSheet)
                                                        If newmysheet.Name = existingName And newmysheet.SheetNumber = oldnumber Then
                                                            MySheet = newmysheet
                                                            Exit For
                                                        End If
                                                    Next
                                                    If MySheet IsNot Nothing Then
                                                        MySheet.Name = ParamValueToSet
                                                    End If
                                                End If
                                            End If
                                        End If
                                    ElseIf (UCase(ParamNameToSet) = SHEET_NUMBER_String Or ParamNameToSet = SheetNumberString) And CheckedView And Not CheckedViewSheet Then
                                        'Sheet number of a view is handled by placing the view on the sheet below
                                    ElseIf InstanceParameter.AsString <> ParamValueToSet Then
                                        InstanceParameter.Set(ParamValueToSet)
                                    End If
                                Catch ex As Exception
                                    If ErrorToReport <> "" Then ErrorToReport = ErrorToReport & vbCrLf
                                    ErrorToReport = ErrorToReport & "'" & InstanceParameter.Definition.Name & "' could not be modified for one or more elements.  It may be protected (grayed out) or of a different input type." & vbCrLf & "    Expected input type is " & "String" & "."
                                End Try
                        End Select
                    End If
                End While
                ' After the loop, an ordinary view with a sheet number request and no matched
                ' parameter is placed on the sheet whose number equals the value, ignoring case.
                ' Sheets come from GlobalSheetElementResult, and only the first match is used.
                If (UCase(ParamNameToSet) = SHEET_NUMBER_String Or ParamNameToSet = SheetNumberString) And CheckedView And Not CheckedViewSheet Then
                    If Not InstanceFound And ParamValueToSet <> "" Then  ' If no Instance param was found, see if we can place the view on the sheet
                        Try
                            Dim er As View = TryCast(currentElement, View) 'This Cast may need to be changed for different elements
                            If er IsNot Nothing Then
                                For Each mysheetitem As Element In GlobalSheetElementResult
                                    Dim newmysheet As ViewSheet = TryCast(mysheetitem, ViewSheet)
                                    If newmysheet Is Nothing Then
                                        Continue For
                                    End If
                                    If newmysheet.SheetNumber.ToLower = ParamValueToSet.ToLower Then
                                        'Add a viewport to the sheet
                                        Dim ViewportPoint As New XYZ(0, 0, 0)
                                        ' The viewport is created at the sheet origin and moved
                                        ' afterwards; the steps below work out the move.
                                        Dim newVP As Viewport = Viewport.Create(MyDoc, newmysheet.Id, er.Id, ViewportPoint)
                                        InstanceFound = True
                                        'Move viewport in cases where it was placed way out of range of the titleblock
                                        Dim startx As Double
                                        Dim starty As Double
                                        Dim endx As Double = newmysheet.Outline.Max.U
                                        Dim endy As Double = newmysheet.Outline.Min.V
                                        ' The sub-transaction deletes every viewport on the sheet,
                                        ' the new one included, reads the sheet outline with them
                                        ' gone, then rolls back so all viewports return. Only the
                                        ' numbers read from the outline outlast the rollback. If
                                        ' Start does not report Started, the maximum U and minimum
                                        ' V read earlier, with viewports present, are used.
                                        Dim Sub1Tran As New SubTransaction(MyDoc)
                                        Dim midpoint As XYZ
                                        Dim newx As Double
                                        Dim newy As Double
                                        Dim width As Double
                                        Dim height As Double
                                        Dim BByWidth As Double
                                        Dim BByHeight As Double
                                        If Sub1Tran.Start() = TransactionStatus.Started Then
                                            For Each item As ElementId In newmysheet.GetAllViewports()
                                                MyDoc.Delete(item)
                                            Next
                                            startx = newmysheet.Outline.Min.U
                                            starty = newmysheet.Outline.Min.V
                                            endx = newmysheet.Outline.Max.U
                                            endy = newmysheet.Outline.Min.V
                                            Sub1Tran.RollBack()
                                        End If
                                        ' The move places the viewport box so its right edge sits
                                        ' 0.6 left of the outline's maximum U and its bottom edge
                                        ' 0.2 above its minimum V. Example: max U 2.75, min V 0,
                                        ' box centre (1, 1), width 1, height 0.5 give newx = 2.75
                                        ' - 1 - 0.5 - 0.6 = 0.65 and newy = 0 - 1 + 0.25 + 0.2 =
                                        ' -0.55. The centre moves to (1.65, 0.45): right edge
                                        ' 2.15, bottom 0.2.
                                        midpoint = (newVP.GetBoxOutline.MaximumPoint + newVP.GetBoxOutline.MinimumPoint) / 2
                                        width = newVP.GetBoxOutline.MaximumPoint.X - newVP.GetBoxOutline.MinimumPoint.X
                                        height = newVP.GetBoxOutline.MaximumPoint.Y - newVP.GetBoxOutline.MinimumPoint.Y
                                        BByWidth = 0.6
                                        BByHeight = 0.2
                                        'Modify X with width of VP
                                        newx = endx - midpoint.X - (width / 2) - BByWidth
                                        'Modify Y with height of VP
                                        newy = endy - midpoint.Y + (height / 2) + BByHeight

                                        ViewportPoint = New XYZ(newx, newy, 0)
                                        ' MoveElement takes a translation vector, not a target
                                        ' point, which is why the offsets above subtract the
                                        ' current box centre.
                                        ElementTransformUtils.MoveElement(MyDoc, newVP.Id, ViewportPoint)
                                        Exit For
                                    End If
                                Next
                            End If
                        Catch ex As Exception
                            ' A failure while placing the view is reported as not found, replacing
                            ' any earlier message.
                            ErrorToReport = "Parameter matching criteria could not be found on one or more elements."
                        End Try
                    End If
                End If
            End If
            ' When no type or instance parameter matched and no circuit or sheet handling marked
            ' success, the not-found message replaces whatever was collected.
            If Not InstanceFound Then
                ErrorToReport = "Parameter matching criteria could not be found on one or more elements."
            End If
        End If
        ' Branches that do not return early reach this point with an empty string, unless a
        ' generic write recorded a message.
        Return ErrorToReport
    End Function
    '----------End Write values to element parameters----------

End Class
