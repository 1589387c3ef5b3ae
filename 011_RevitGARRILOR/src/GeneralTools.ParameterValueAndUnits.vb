' Turns Revit parameter values into display strings and converts lengths between feet and the
' project's length display unit. ReturnParameterValue branches on the parameter's storage type.
' Doubles go through UnitUtils with the parameter's own unit type, element ids are resolved to
' element names through the document, integers become workset names or fixed words for a few named
' parameters, and strings pass through. GetTypeParameterSetIterator gives callers an enumerator
' over an element's type parameters, or Nothing when no type can be reached. The two conversion
' functions read the same Length format option from the document's Units and use reciprocal
' factors, so for every unit they list a value sent through one and then the other returns to its
' start.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes

Partial Public Class GeneralTools
    ''' <summary>
    ''' Exceptions raised inside are swallowed by the outer Try, and whatever ReturnValue held at
    ''' that moment is returned, starting from an empty string. A caller therefore cannot tell an
    ''' empty string parameter, a valueless double and a failed read apart. The document is used
    ''' only to resolve element ids and worksets.
    ''' </summary>
    Public Function ReturnParameterValue(ByVal ParameterToReturn As Parameter, ByVal MyDoc As Document) As String
        Dim ReturnValue As String = ""
        Try

            Select Case ParameterToReturn.StorageType
                Case StorageType.Double
                    'Length Parameter - Convert to output units
                    Dim TempValue As Double
                    TempValue = ParameterToReturn.AsDouble
                    ' A double with no value is reported as an empty string, even though AsDouble
                    ' above already produced a number for it.
                    If ParameterToReturn.HasValue = False Then
                        ReturnValue = ""
                    Else
                        Try
                            'Convert the internal unit value to our project's unit type
                            Dim Value As Double
                            ' The conversion uses the parameter's own unit type, not the project's
                            ' Length setting, so a 1 ft length displayed in millimetres comes out
                            ' as 304.8. CStr formats with the current culture, so the decimal
                            ' separator follows the machine's settings.
                            Value = UnitUtils.ConvertFromInternalUnits(TempValue, ParameterToReturn.GetUnitTypeId())
                            ReturnValue = CStr(Value)
                        Catch ex As Exception
                            ' If the conversion throws, the raw internal value is shown instead,
                            ' so this text can be in a different unit from successfully converted
                            ' values.
                            ReturnValue = ParameterToReturn.AsDouble.ToString
                        End Try
                    End If

                Case StorageType.ElementId
                    'Parameters that are stored as an elementID include:
                    'Categories
                    'Materials
                    'Types
                    'Levels
                    'Scope Box
                    'Workset
                    ' Phase
                    Try
                        Dim DopeID As Boolean = False
                        ' Each label is the display name of a built-in parameter in the running
                        ' Revit language, so the name test below can match localized names as well
                        ' as the English literals.
                        Dim LevelLabel As String = LabelUtils.GetLabelFor(CType(-1001952, BuiltInParameter))
                        Dim RefLevelLabel As String = LabelUtils.GetLabelFor(CType(-1001383, BuiltInParameter))
                        Dim UpperLimitLabel As String = LabelUtils.GetLabelFor(CType(-1006922, BuiltInParameter))
                        Dim BaseLevelLabel As String = LabelUtils.GetLabelFor(CType(-1001350, BuiltInParameter))
                        Dim BaseConstraintLabel As String = LabelUtils.GetLabelFor(BuiltInParameter.WALL_BASE_CONSTRAINT)
                        Dim TopConstraintLabel As String = LabelUtils.GetLabelFor(BuiltInParameter.WALL_HEIGHT_TYPE)
                        Dim SchedLevelLabel As String = LabelUtils.GetLabelFor(CType(-1001365, BuiltInParameter))
                        Dim PhaseCreatedLabel As String = LabelUtils.GetLabelFor(BuiltInParameter.PHASE_CREATED)
                        Dim ViewScopeLabel As String = LabelUtils.GetLabelFor(CType(-1012202, BuiltInParameter))
                        Dim TargetViewLabel As String = LabelUtils.GetLabelFor(CType(-1140755, BuiltInParameter))
                        Dim ViewTemplateLabel As String = LabelUtils.GetLabelFor(CType(-1005176, BuiltInParameter))
                        Dim ScopeBoxLabel As String = LabelUtils.GetLabelFor(CType(-1002108, BuiltInParameter))
                        Dim UnderlayLabel As String = "Underlay"
                        ' Only this label lookup is guarded. If it throws, the English fallback
                        ' set above is kept, whereas a failure in any of the other lookups jumps
                        ' to the catch that returns the bare id.
                        Try
                            UnderlayLabel = LabelUtils.GetLabelFor(CType(-1005153, BuiltInParameter))
                        Catch ex As Exception

                        End Try

                        Dim DistSystemLabel As String = LabelUtils.GetLabelFor(CType(-1140064, BuiltInParameter))
                        Dim SecondaryDistSystemLabel As String = LabelUtils.GetLabelFor(CType(-1140088, BuiltInParameter))
                        Dim LoadClassificationLabel As String = LabelUtils.GetLabelFor(CType(-1140120, BuiltInParameter))
                        Dim PhaseLabel As String = LabelUtils.GetLabelFor(CType(-1012113, BuiltInParameter))
                        Dim MaterialLabel As String = LabelUtils.GetLabelFor(CType(-1002107, BuiltInParameter))
                        ' Definition names are compared in lower case. The entries that use
                        ' Contains match any name holding that text, so "Phase Demolished" or
                        ' "Structural Material" takes this branch just as an exact "Phase" does. A
                        ' match means the id is shown as the referenced element's name alone.
                        If DopeID = True Or
                           ParameterToReturn.Definition.Name.ToLower = "distribution system" Or
                           ParameterToReturn.Definition.Name.ToLower = "secondary distribution system" Or
                           ParameterToReturn.Definition.Name.ToLower = "level" Or
                           ParameterToReturn.Definition.Name.ToLower = "reference level" Or
                           ParameterToReturn.Definition.Name.ToLower = "upper limit" Or
                           ParameterToReturn.Definition.Name.ToLower = "base level" Or
                           ParameterToReturn.Definition.Name.ToLower = "base constraint" Or
                           ParameterToReturn.Definition.Name.ToLower = "top constraint" Or
                           ParameterToReturn.Definition.Name.ToLower = "schedule level" Or
                           ParameterToReturn.Definition.Name.ToLower.Contains("load classification") Or
                           ParameterToReturn.Definition.Name.ToLower = "phase created" Or
                           ParameterToReturn.Definition.Name.ToLower.Contains("phase") Or
                           ParameterToReturn.Definition.Name.ToLower = "scope box" Or
                           ParameterToReturn.Definition.Name.ToLower = "target view" Or
                           ParameterToReturn.Definition.Name.ToLower = "view template" Or
                           ParameterToReturn.Definition.Name.ToLower = "underlay" Or
                           ParameterToReturn.Definition.Name.ToLower.Contains("material") Or
                           ParameterToReturn.Definition.Name.ToLower = DistSystemLabel.ToLower Or
                           ParameterToReturn.Definition.Name.ToLower = SecondaryDistSystemLabel.ToLower Or
                           ParameterToReturn.Definition.Name.ToLower = LevelLabel.ToLower Or
                           ParameterToReturn.Definition.Name.ToLower = RefLevelLabel.ToLower Or
                           ParameterToReturn.Definition.Name.ToLower = UpperLimitLabel.ToLower Or
                           ParameterToReturn.Definition.Name.ToLower = BaseLevelLabel.ToLower Or
                           ParameterToReturn.Definition.Name.ToLower = BaseConstraintLabel.ToLower Or
                           ParameterToReturn.Definition.Name.ToLower = TopConstraintLabel.ToLower Or
                           ParameterToReturn.Definition.Name.ToLower = SchedLevelLabel.ToLower Or
                           ParameterToReturn.Definition.Name.ToLower.Contains(LoadClassificationLabel.ToLower) Or
                           ParameterToReturn.Definition.Name.ToLower.Contains(PhaseLabel.ToLower) Or
                           ParameterToReturn.Definition.Name.ToLower = PhaseCreatedLabel.ToLower Or
                           ParameterToReturn.Definition.Name.ToLower = ViewScopeLabel.ToLower Or
                           ParameterToReturn.Definition.Name.ToLower = TargetViewLabel.ToLower Or
                           ParameterToReturn.Definition.Name.ToLower = ViewTemplateLabel.ToLower Or
                           ParameterToReturn.Definition.Name.ToLower = UnderlayLabel.ToLower Or
                           ParameterToReturn.Definition.Name.ToLower.Contains(MaterialLabel.ToLower) Then
                            'THIS IS A REVIT ELEMENT - RETURN THE ELEMENT ID'S NAME
                            Dim DocElem As Element
                            DocElem = MyDoc.GetElement(ParameterToReturn.AsElementId)
                            ' When the id resolves to nothing in this document, the bare integer
                            ' is returned, and an id of -1 is then turned into "none" below.
                            If DocElem Is Nothing Then
                                ReturnValue = ParameterToReturn.AsElementId.IntegerValue.ToString
                            Else
                                ReturnValue = DocElem.Name
                            End If
                        Else
                            'WE DON'T KNOW WHAT IT IS - AT LEAST SHOW THE ID
                            If ParameterToReturn.Definition.Name.ToLower = ScopeBoxLabel.ToLower Then
                                ReturnValue = ParameterToReturn.AsElementId.IntegerValue.ToString

                            Else
                                ' Any other element-id parameter keeps its id visible. For
                                ' example, id 12345 of an element named Wall 1 gives "ID:[12345]
                                ' Wall 1", and an id that resolves to nothing gives "ID:[12345]".
                                Dim DocElem As Element
                                DocElem = MyDoc.GetElement(ParameterToReturn.AsElementId)
                                If DocElem Is Nothing Then
                                    ReturnValue = "ID:[" & ParameterToReturn.AsElementId.IntegerValue.ToString & "]"
                                Else
                                    ReturnValue = "ID:[" & ParameterToReturn.AsElementId.IntegerValue.ToString & "] " & DocElem.Name
                                End If
                            End If
                        End If

                        ' Both output forms of id -1 are replaced with "none", while other
                        ' unresolved ids keep their number.
                        If ReturnValue = "-1" Or ReturnValue = "ID:[-1]" Then
                            'This is an invalid ID - leave blank
                            ReturnValue = "none"
                        End If
                    Catch ex As Exception
                        ' Reached when a label lookup or an element access throws. The id is still
                        ' shown, in the same form used for unrecognised parameters.
                        ReturnValue = "ID:[" & ParameterToReturn.AsElementId.IntegerValue.ToString & "]"
                    End Try
                ' The raw integer text is the default. It is replaced only when one of the named
                ' cases below finds a match, so an unmatched workset id or enum code is returned
                ' as the number.
                Case StorageType.Integer
                    'This is a Workset, Enum, Visibility, Phase, or boolean.
                    ReturnValue = ParameterToReturn.AsInteger.ToString
                    'Check for a workset, provide name
                    If ParameterToReturn.Definition.Name.ToLower = "workset" Then
                        'WORKSET
                        Dim worksetFound As Boolean = False
                        ' Worksets are searched one kind at a time: user first, then standard,
                        ' view, other and family. The first workset whose id equals the integer
                        ' wins, and the worksetFound flag skips every later kind.
                        Dim wi As New FilteredWorksetCollector(MyDoc)
                        wi.OfKind(WorksetKind.UserWorkset)
                        For Each i In wi
                            If (i.Kind = WorksetKind.UserWorkset) Then
                                If ParameterToReturn.AsInteger = i.Id.IntegerValue Then
                                    ReturnValue = i.Name
                                    worksetFound = True
                                    Exit For
                                End If

                            End If
                        Next

                        If worksetFound = False Then
                            'Phase/workset ID might be lower than user worksets - iterate through all other worksets
                            Dim wa As New FilteredWorksetCollector(MyDoc)
                            wa.OfKind(WorksetKind.StandardWorkset)
                            For Each i In wa
                                If (i.Kind = WorksetKind.StandardWorkset) Then
                                    If ParameterToReturn.AsInteger = i.Id.IntegerValue Then
                                        ReturnValue = i.Name
                                        worksetFound = True
                                        Exit For ' Just in case

                                    End If

                                End If
                            Next
                        End If

                        If worksetFound = False Then
                            'Phase/workset ID might be lower than user worksets - iterate through all other worksets
                            Dim wa As New FilteredWorksetCollector(MyDoc)
                            wa.OfKind(WorksetKind.ViewWorkset)
                            For Each i In wa
                                If (i.Kind = WorksetKind.ViewWorkset) Then
                                    If ParameterToReturn.AsInteger = i.Id.IntegerValue Then
                                        ReturnValue = i.Name
                                        worksetFound = True
                                        Exit For ' Just in case

                                    End If

                                End If
                            Next
                        End If

                        If worksetFound = False Then
                            'Phase/workset ID might be lower than user worksets - iterate through all other worksets
                            Dim wa As New FilteredWorksetCollector(MyDoc)
                            wa.OfKind(WorksetKind.OtherWorkset)
                            For Each i In wa
                                If (i.Kind = WorksetKind.OtherWorkset) Then
                                    If ParameterToReturn.AsInteger = i.Id.IntegerValue Then
                                        ReturnValue = i.Name
                                        worksetFound = True
                                        Exit For

                                    End If

                                End If
                            Next
                        End If

                        ' Family worksets are the last kind tried; if none match, the integer text
                        ' set above remains.
                        If worksetFound = False Then
                            'Phase/workset ID might be lower than user worksets - iterate through all other worksets
                            Dim wa As New FilteredWorksetCollector(MyDoc)
                            wa.OfKind(WorksetKind.FamilyWorkset)
                            For Each i In wa
                                If (i.Kind = WorksetKind.FamilyWorkset) Then
                                    If ParameterToReturn.AsInteger = i.Id.IntegerValue Then
                                        ReturnValue = i.Name
                                        worksetFound = True
                                        Exit For

                                    End If

                                End If
                            Next
                        End If
                    ElseIf ParameterToReturn.Definition.Name.ToLower = "discipline" Then
                        'Provide text values for discipline
                        If ReturnValue = "1" Then
                            ' Codes are matched as text, so only these exact values are renamed;
                            ' 4095 maps to Coordination, and any other value, such as 3, stays
                            ' numeric.
                            ReturnValue = "Architectural"
                        ElseIf ReturnValue = "2" Then
                            ReturnValue = "Structural"
                        ElseIf ReturnValue = "4" Then
                            ReturnValue = "Mechanical"
                        ElseIf ReturnValue = "8" Then
                            ReturnValue = "Electrical"
                        ElseIf ReturnValue = "16" Then
                            ReturnValue = "Plumbing"
                        ElseIf ReturnValue = "4095" Then
                            ReturnValue = "Coordination"
                        End If
                    ElseIf ParameterToReturn.Definition.Name.ToLower = "detail level" Then
                        'Provide text values for detail level
                        If ReturnValue = "1" Then
                            ' Only 1, 2 and 3 become words; 0 or any other value stays numeric.
                            ReturnValue = "Coarse"
                        ElseIf ReturnValue = "2" Then
                            ReturnValue = "Medium"
                        ElseIf ReturnValue = "3" Then
                            ReturnValue = "Fine"

                        End If
                    ElseIf ParameterToReturn.Definition.Name.ToLower = "underlay orientation" Then
                        'Provide text values for underlay
                        If ReturnValue = "0" Then
                            ' Only 0 and 1 are translated; other values are left as numbers.
                            ReturnValue = "Plan"
                        ElseIf ReturnValue = "1" Then
                            ReturnValue = "Reflected Ceiling Plan"

                        End If
                    End If


                ' Revit's own formatted text is used here, because there is no raw value to
                ' convert.
                Case StorageType.None
                    'This is a shared parameter that hasn't specified a type
                    'This is an unknown type - return the formatted value
                    ReturnValue = ParameterToReturn.AsValueString
                Case StorageType.String
                    ' String parameters pass through unchanged, so an unset string may come back
                    ' as Nothing rather than an empty string.
                    ReturnValue = ParameterToReturn.AsString

            End Select

        Catch ex As Exception
        End Try

        Return ReturnValue
    End Function
    ''' <summary>
    ''' Returns an enumerator over the parameters of the element's type: the family symbol for a
    ''' family instance, otherwise whatever element GetTypeId points to. When no type element is
    ''' found, or any call throws, the function ends without a Return and so yields Nothing. Callers
    ''' must therefore test for Nothing before enumerating.
    ''' </summary>
    Public Function GetTypeParameterSetIterator(ByVal CurrentElem As Element, ByVal MyDoc As Document) As ParameterSetIterator
        'This function identifies if we have an instance parameter listed, and if so, it collects the enumerator for the parameter set of the TYPE.

        Try
            'Collect the TYPID for the current element.
            'Get the current type for this element. Based on the current element, collect the type.

            Dim myFI As FamilyInstance = TryCast(CurrentElem, FamilyInstance)

            If myFI IsNot Nothing Then
                Dim Params As ParameterSetIterator
                ' Symbol is used directly, which skips the type-id lookup used for other elements.
                Params = myFI.Symbol.Parameters.GetEnumerator

                Return Params
                'Carry on processing instance parameters for this family, add in the type parameters as required.
            Else
                'This element has no type (a loadable system type might have this)
                Dim myTypeID As ElementId
                ' For an element without a type this gives an invalid id rather than Nothing, so
                ' it is the GetElement lookup below that actually detects the missing type.
                myTypeID = CurrentElem.GetTypeId()
                '(Might not make it through here, if it fails, this element has no associated type)

                If myTypeID IsNot Nothing Then
                    Dim myType As Element
                    'Get the current type for this element.
                    myType = MyDoc.GetElement(myTypeID)
                    If myType IsNot Nothing Then
                        'Trying to reduce some potential crashes here - light-handed error management at best
                        '(Can't figure out the cause of a crash after an upgrade to build in error handling)
                        Dim TypeParams As ParameterSet
                        ' The whole parameter set of the type element is exposed, with no
                        ' filtering.
                        TypeParams = myType.Parameters
                        Dim Params As ParameterSetIterator
                        Params = TypeParams.GetEnumerator
                        'Now, we have a type - we need to get the parameters associated with it.
                        Return Params
                    Else
                        'No type found
                    End If
                Else
                    'No Type ID found
                End If
            End If
        Catch ex As Exception
            Dim MsgString As String = ""
        End Try

    End Function

    ''' <summary>
    ''' Takes a length in feet, Revit's internal length unit, and scales it to the unit the project
    ''' displays lengths in. For example, 2.5 ft in a millimetre project gives 2.5 × 304.8 = 762.
    ''' Metres-and-centimetres is treated as plain metres and fractional inches as plain inches, so
    ''' the result is always a single number, never split parts.
    ''' </summary>
    Public Function ConvertFeetToProjectUnits(ByVal FeetInput As Double, ByVal MyDoc As Document) As Double
        'Get our unit settings for the project
        Dim myUnits As Units
        myUnits = MyDoc.GetUnits
        ' Only the Length spec is consulted, so these factors suit lengths alone; areas or volumes
        ' would need their squared or cubed factors.
        Dim MyResult As ForgeTypeId = myUnits.GetFormatOptions(SpecTypeId.Length).GetUnitTypeId()

        If MyResult = UnitTypeId.Millimeters Then

            Return FeetInput * 304.8

        ElseIf MyResult = UnitTypeId.Centimeters Then

            Return FeetInput * 30.48

        ElseIf MyResult = UnitTypeId.Decimeters Then

            Return FeetInput * 3.048

        ElseIf MyResult = UnitTypeId.Meters Then

            Return FeetInput * 0.3048

        ElseIf MyResult = UnitTypeId.MetersCentimeters Then

            Return FeetInput * 0.3048

        ElseIf MyResult = UnitTypeId.Feet Then

            ' Feet and feet-and-fractional-inches need no scaling, because the input is already in
            ' feet.
            Return FeetInput

        ElseIf MyResult = UnitTypeId.FeetFractionalInches Then

            Return FeetInput

        ElseIf MyResult = UnitTypeId.FractionalInches Then

            ' Twelve inches per foot, so 2.5 ft gives 30.
            Return FeetInput * 12

        ElseIf MyResult = UnitTypeId.Inches Then

            Return FeetInput * 12
        Else
            'WE DON'T EXPECT TO GET HERE.
            Return FeetInput

        End If

    End Function
    ''' <summary>
    ''' This function converts from the project's chosen unit type to feet
    ''' </summary>
    ''' <param name="FeetInput">Input value in Revit project units</param>
    ''' <param name="MyDoc">Current Revit Document</param>
    ''' <returns>Value in feet</returns>
    ''' <remarks></remarks>
    Public Function ConvertProjectUnitsToFeet(ByVal FeetInput As Double, ByVal MyDoc As Document) As Double
        'Get our unit settings for the project
        Dim myUnits As Units
        myUnits = MyDoc.GetUnits
        ' Uses the same unit checks as ConvertFeetToProjectUnits, dividing where that function
        ' multiplies. For example, 762 in a millimetre project gives 762 / 304.8 = 2.5 ft, and a
        ' unit not listed returns the input unchanged.
        Dim MyResult As ForgeTypeId = myUnits.GetFormatOptions(SpecTypeId.Length).GetUnitTypeId()

        If MyResult = UnitTypeId.Millimeters Then

            Return FeetInput / 304.8

        ElseIf MyResult = UnitTypeId.Centimeters Then

            Return FeetInput / 30.48

        ElseIf MyResult = UnitTypeId.Decimeters Then

            Return FeetInput / 3.048

        ElseIf MyResult = UnitTypeId.Meters Then

            Return FeetInput / 0.3048

        ElseIf MyResult = UnitTypeId.MetersCentimeters Then

            Return FeetInput / 0.3048

        ElseIf MyResult = UnitTypeId.Feet Then

            Return FeetInput

        ElseIf MyResult = UnitTypeId.FeetFractionalInches Then

            Return FeetInput

        ElseIf MyResult = UnitTypeId.FractionalInches Then

            ' Inches and fractional inches are divided by 12, so 30 gives 2.5 ft.
            Return FeetInput / 12

        ElseIf MyResult = UnitTypeId.Inches Then

            Return FeetInput / 12

        Else
            'WE DON'T EXPECT TO GET HERE.
            Return FeetInput

        End If

    End Function
End Class
