' Reads the value of a named parameter from a Revit element and returns it as a string. First, a
' set of special cases checks whether the name matches one of a few electrical built-in parameter
' labels, a "circuit."-prefixed form of some of them, or a view name. Those cases read the value
' directly from an ElectricalSystem, from the circuits a FamilyInstance belongs to, from a panel
' schedule sheet, or from a view template. A flag set by those cases skips the generic lookup;
' otherwise the element's own parameters are searched and, if the result is still empty, its type
' parameters. InstanceTypeEither chooses which stages run, and ReturnParameterValue formats each
' value the generic stages find.
Imports Autodesk.Revit.DB

Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' InstanceTypeEither is compared case-sensitively with "Instance", "Type" and "Either"; any
    ''' other text runs no stage and returns "". AddApostropheToNumberStringStartingWithZero is only
    ''' passed on to ReturnParameterValue, so the special cases ignore it. The result starts as ""
    ''' and stays "" when no stage finds a match.
    ''' </summary>
    Public Function GetParameterValuebyName(currentElement As Element, _
                                        ParameterName As String, MyDoc As Document, _
                                            InstanceTypeEither As String, AddApostropheToNumberStringStartingWithZero As Boolean) As String
        GetParameterValuebyName = ""
        ' The labels come from LabelUtils.GetLabelFor, so matching follows the display names Revit
        ' gives these built-in parameters in the running session rather than fixed text. Every
        ' comparison against them lowercases both sides, so "CIRCUIT.X" and "circuit.x" match
        ' alike.
        Dim sCircuitNumber As String = LabelUtils.GetLabelFor(CType(-1140103, BuiltInParameter))
        Dim sPanelName As String = LabelUtils.GetLabelFor(CType(-1140104, BuiltInParameter))
        Dim sAppLoadKVA As String = LabelUtils.GetLabelFor(CType(-1140004, BuiltInParameter))
        Dim sLoadName As String = LabelUtils.GetLabelFor(CType(-1140089, BuiltInParameter))
        Dim sCircuitRating As String = LabelUtils.GetLabelFor(CType(-1140038, BuiltInParameter))
        Dim sCircuitFrame As String = LabelUtils.GetLabelFor(CType(-1140154, BuiltInParameter))
        ' Set by any special case that claims the name, even when the value it reads turns out
        ' empty. The "Either" named lookup tests this flag, but the type search further down tests
        ' the result string instead.
        Dim bFoundAlready As Boolean = False

        ' Special cases run only for "Instance" and "Either"; a "Type" request goes straight to
        ' the type search.
        If InstanceTypeEither = "Instance" Or InstanceTypeEither = "Either" Then
            'Parameter that are stored one way in Panel and the other in the Wire

            'There is a parameter called view name that is a INSTANCE parameter but can be changed to an INSTANCE PROPERTY by Revit.
            'So we need to check for it here and return the value if it is.  If its not an Instance Property then it has to be a Type Property
            'and will be handled below
            If ParameterName.ToLower = "view name" Then
                ' Only view templates get a value here, "[VIEW TEMPLATE] " followed by the element
                ' name. For an ordinary view the flag stays clear, so the generic lookup below
                ' reads the parameter as usual.
                Dim vCurrentView As Autodesk.Revit.DB.View = TryCast(currentElement, Autodesk.Revit.DB.View)
                If vCurrentView IsNot Nothing Then
                    Try
                        If vCurrentView.IsTemplate Then
                            GetParameterValuebyName = "[VIEW TEMPLATE] " & CType(vCurrentView, Element).Name
                            bFoundAlready = True
                        End If

                    Catch ex As Exception
                        Dim s As String = ""
                    End Try
                End If
            End If

            ' The name must be "circuit." followed by the load-name label. An ElectricalSystem
            ' element is handled first; a FamilyInstance is handled by the loop below. The cast to
            ' the other type gives Nothing, so only one of the two paths can produce a value.
            If ParameterName.ToLower = "circuit." & sLoadName.ToLower Then
                Dim eCurrentElectricSysteml As Electrical.ElectricalSystem = TryCast(currentElement, Electrical.ElectricalSystem)
                If eCurrentElectricSysteml IsNot Nothing Then
                    ' Only systems whose CircuitType is enum value 1 or 2 are read here. The flag
                    ' is set even if reading LoadName throws, which leaves the result as "".
                    If eCurrentElectricSysteml.CircuitType = CType(1, Electrical.CircuitType) Or eCurrentElectricSysteml.CircuitType = CType(2, Electrical.CircuitType) Then
                        Try
                            GetParameterValuebyName = eCurrentElectricSysteml.LoadName
                        Catch ex As Exception

                        End Try
                        bFoundAlready = True
                    End If
                End If

                ' For a family instance, the value comes from the first electrical system, in the
                ' order the set yields them, whose base equipment is a different element. This
                ' skips systems the instance itself is the base equipment of and takes one it
                ' belongs to.
                Dim fiCurrentLightEquipmentFixture As FamilyInstance = TryCast(currentElement, FamilyInstance)
                If fiCurrentLightEquipmentFixture IsNot Nothing Then
                    Dim mModel = fiCurrentLightEquipmentFixture.MEPModel
                    If mModel IsNot Nothing Then
                        Dim eSysList = mModel.getelectricalsystems
                        If eSysList IsNot Nothing Then
                            For Each elsys As Electrical.ElectricalSystem In eSysList
                                Try
                                    ' Systems with no base equipment are skipped. An exception
                                    ' from one system is swallowed, so the loop moves on to the
                                    ' next.
                                    If DirectCast(elsys, MEPSystem).BaseEquipment IsNot Nothing Then
                                        If DirectCast(elsys, MEPSystem).BaseEquipment.Id <> fiCurrentLightEquipmentFixture.Id Then
                                            GetParameterValuebyName = elsys.LoadName
                                            bFoundAlready = True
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
            ' Uses the same circuit search as the load-name case but reads Rating. The Double is
            ' converted to the String result implicitly, so a rating of 20 becomes "20". Unlike
            ' the load-name case there is no circuit-type filter, and an error anywhere in the
            ' block leaves the flag clear.
            If ParameterName.ToLower = "circuit." & sCircuitRating.ToLower Then
                Try
                    Dim fiCurrentLightEquipmentFixture As FamilyInstance = TryCast(currentElement, FamilyInstance)
                    If fiCurrentLightEquipmentFixture IsNot Nothing Then
                        Dim mModel As MEPModel = fiCurrentLightEquipmentFixture.MEPModel
                        If mModel IsNot Nothing Then
                            Dim eSysList As HashSet(Of Electrical.ElectricalSystem) = mModel.GetElectricalSystems
                            If eSysList IsNot Nothing Then
                                For Each eSys As Electrical.ElectricalSystem In eSysList
                                    Try
                                        If eSys.BaseEquipment IsNot Nothing Then
                                            If eSys.BaseEquipment.Id <> fiCurrentLightEquipmentFixture.Id Then
                                                GetParameterValuebyName = eSys.Rating 'what is the rating
                                                bFoundAlready = True
                                                Exit For
                                            End If
                                        End If
                                    Catch ex As Exception

                                    End Try
                                Next
                            End If
                        End If
                    Else
                        ' Reached only when the element is not a FamilyInstance; an electrical
                        ' system element reports its own Rating.
                        Dim eCurrentElectricSystem As Electrical.ElectricalSystem = TryCast(currentElement, Electrical.ElectricalSystem)
                        If eCurrentElectricSystem IsNot Nothing Then
                            GetParameterValuebyName = eCurrentElectricSystem.Rating
                            bFoundAlready = True
                        End If

                    End If
                Catch ex As Exception

                End Try
            End If

            ' Mirrors the rating case exactly but reads Frame, both for circuits of a family
            ' instance and for an electrical system element.
            If ParameterName.ToLower = "circuit." & sCircuitFrame.ToLower Then
                Try
                    Dim fiCurrentLightEquipmentFixture As FamilyInstance = TryCast(currentElement, FamilyInstance)
                    If fiCurrentLightEquipmentFixture IsNot Nothing Then
                        Dim mModel As MEPModel = fiCurrentLightEquipmentFixture.MEPModel
                        If mModel IsNot Nothing Then
                            Dim eSysList As HashSet(Of Electrical.ElectricalSystem) = mModel.GetElectricalSystems
                            If eSysList IsNot Nothing Then
                                For Each eSys As Electrical.ElectricalSystem In eSysList
                                    Try
                                        If eSys.BaseEquipment IsNot Nothing Then
                                            If eSys.BaseEquipment.Id <> fiCurrentLightEquipmentFixture.Id Then
                                                GetParameterValuebyName = eSys.Frame
                                                bFoundAlready = True
                                                Exit For
                                            End If
                                        End If
                                    Catch ex As Exception

                                    End Try
                                Next
                            End If
                        End If
                    Else
                        Dim eCurrentElectricSystem As Electrical.ElectricalSystem = TryCast(currentElement, Electrical.ElectricalSystem)
                        If eCurrentElectricSystem IsNot Nothing Then
                            GetParameterValuebyName = eCurrentElectricSystem.Frame
                            bFoundAlready = True
                        End If

                    End If
                Catch ex As Exception

                End Try
            End If

            ' Circuit number is matched against the bare label, with no "circuit." prefix.
            If ParameterName.ToLower = sCircuitNumber.ToLower Then
                Dim eCurrentElectricSystem As Electrical.ElectricalSystem = TryCast(currentElement, Electrical.ElectricalSystem)
                If eCurrentElectricSystem IsNot Nothing Then
                    ' Uses the same two CircuitType values as the load-name case; a system of any
                    ' other type leaves the flag clear and falls through to the generic lookup.
                    If eCurrentElectricSystem.CircuitType = CType(1, Electrical.CircuitType) Or eCurrentElectricSystem.CircuitType = CType(2, Electrical.CircuitType) Then
                        Try
                            GetParameterValuebyName = eCurrentElectricSystem.CircuitNumber
                        Catch ex As Exception

                        End Try

                        bFoundAlready = True
                    End If
                Else 'try yellow fixture
                    ' Only elements in the electrical equipment category are tried here. The
                    ' category's integer id is compared with the enum value, and the circuit
                    ' number is taken from the first system whose base equipment is another
                    ' element.
                    Try
                        If currentElement.Category IsNot Nothing Then
                            If currentElement.Category.Id.IntegerValue = BuiltInCategory.OST_ElectricalEquipment Then
                                Dim fiCurrentLightEquipmentFixture As FamilyInstance = TryCast(currentElement, FamilyInstance)
                                If fiCurrentLightEquipmentFixture IsNot Nothing Then
                                    Dim mModel = fiCurrentLightEquipmentFixture.MEPModel
                                    If mModel IsNot Nothing Then
                                        Dim eSysList = mModel.getelectricalsystems
                                        If eSysList IsNot Nothing Then
                                            For Each elsys As Electrical.ElectricalSystem In eSysList
                                                Try
                                                    If DirectCast(elsys, MEPSystem).BaseEquipment IsNot Nothing Then
                                                        If DirectCast(elsys, MEPSystem).BaseEquipment.Id <> fiCurrentLightEquipmentFixture.Id Then
                                                            GetParameterValuebyName = elsys.CircuitNumber
                                                            bFoundAlready = True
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
                        End If
                    Catch ex As Exception

                    End Try

                End If
            End If

            ' Panel name has three sources, tried by element kind: an electrical system of circuit
            ' type 1 or 2, a panel schedule placed on a sheet, or an electrical equipment
            ' instance.
            If ParameterName.ToLower = sPanelName.ToLower Then
                Dim eCurrentElectricSystem As Electrical.ElectricalSystem = TryCast(currentElement, Electrical.ElectricalSystem)
                If eCurrentElectricSystem IsNot Nothing Then
                    If eCurrentElectricSystem.CircuitType = CType(1, Electrical.CircuitType) Or eCurrentElectricSystem.CircuitType = CType(2, Electrical.CircuitType) Then
                        Try
                            GetParameterValuebyName = eCurrentElectricSystem.PanelName
                        Catch ex As Exception

                        End Try
                        bFoundAlready = True
                    End If
                Else
                    Try
                        ' For a schedule sheet instance, the panel is found through the schedule
                        ' view's GetPanel id and a document lookup, and that element's Name is
                        ' returned. The flag is set only when the element exists, so a missing
                        ' panel lets the generic lookup run.
                        Dim pssiPanelScheduleSheetInstance As Electrical.PanelScheduleSheetInstance = TryCast(currentElement, Electrical.PanelScheduleSheetInstance)
                        If pssiPanelScheduleSheetInstance IsNot Nothing Then
                            Dim psvView As Electrical.PanelScheduleView = pssiPanelScheduleSheetInstance.GetSchedule()
                            If psvView IsNot Nothing Then
                                Dim eid As ElementId = psvView.GetPanel
                                Dim S_panelname As String = ""
                                If eid IsNot Nothing Then
                                    Dim ePanel As Element = MyDoc.GetElement(eid)
                                    If ePanel IsNot Nothing Then
                                        S_panelname = ePanel.Name
                                        GetParameterValuebyName = S_panelname
                                        bFoundAlready = True
                                    End If
                                End If
                            End If
                        Else 'try yellow circuit fixture

                            ' Electrical equipment takes PanelName from the first system whose
                            ' base equipment is a different element, using the same rule as the
                            ' circuit number fallback.
                            If currentElement.Category IsNot Nothing Then
                                If currentElement.Category.Id.IntegerValue = BuiltInCategory.OST_ElectricalEquipment Then
                                    Dim fiCurrentLightEquipmentFixture As FamilyInstance = TryCast(currentElement, FamilyInstance)
                                    If fiCurrentLightEquipmentFixture IsNot Nothing Then
                                        Dim mModel = fiCurrentLightEquipmentFixture.MEPModel
                                        If mModel IsNot Nothing Then
                                            Dim eSysList = mModel.getelectricalsystems
                                            If eSysList IsNot Nothing Then
                                                For Each elsys As Electrical.ElectricalSystem In eSysList
                                                    Try
                                                        If DirectCast(elsys, MEPSystem).BaseEquipment IsNot Nothing Then
                                                            If DirectCast(elsys, MEPSystem).BaseEquipment.Id <> fiCurrentLightEquipmentFixture.Id Then
                                                                GetParameterValuebyName = elsys.PanelName
                                                                bFoundAlready = True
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
                            End If
                        End If
                    Catch ex As Exception

                    End Try
                End If
            End If

            ' Apparent load is read only from electrical systems of circuit type 1 or 2. Any other
            ' element falls through to the generic lookup.
            If ParameterName.ToLower = sAppLoadKVA.ToLower Then
                Dim eCurrentElectricSystem As Electrical.ElectricalSystem = TryCast(currentElement, Electrical.ElectricalSystem)
                If eCurrentElectricSystem IsNot Nothing Then
                    If eCurrentElectricSystem.CircuitType = CType(1, Electrical.CircuitType) Or eCurrentElectricSystem.CircuitType = CType(2, Electrical.CircuitType) Then
                        Try
                            ' ApparentLoad goes through Val on its text form, is divided by
                            ' 10.76391 and rounded to a whole number. For example, 1076.391 gives
                            ' 100, which is stored as "100".
                            Dim _w As Double = CStr(Math.Round(Val(eCurrentElectricSystem.ApparentLoad) / 10.76391, 0))
                            GetParameterValuebyName = CStr(_w)
                        Catch ex As Exception

                        End Try
                        bFoundAlready = True
                    End If
                End If
            End If
        End If

        ' For "Either" with no special-case match, every parameter with this name is collected
        ' with GetParameters. Each is formatted in turn until one gives a non-empty string.
        If InstanceTypeEither = "Either" Then
            If bFoundAlready = False Then 'if we didnt find it on the instance, check the type
                Dim lp As New List(Of Parameter)
                lp = currentElement.GetParameters(ParameterName)
                For Each Param As Parameter In lp
                    ' And binds tighter than Or, so a parameter is used when its Id text is
                    ' neither "-1006601" nor "-1007101", or when it is the only parameter with
                    ' this name. A lone match carrying one of those ids is still read.
                    If Param.Id.ToString <> "-1006601" And Param.Id.ToString <> "-1007101" Or lp.Count = 1 Then
                        GetParameterValuebyName = ReturnParameterValue(Param, MyDoc, AddApostropheToNumberStringStartingWithZero)
                        If GetParameterValuebyName <> "" Then Exit For
                    End If
                Next
            End If


        ElseIf InstanceTypeEither = "Instance" Or InstanceTypeEither = "Either" Then
            ' do Instance Search
            If bFoundAlready = False Then
                'do the normal lookup now
                Dim piCurrentElementInstanceParameters As ParameterSetIterator = currentElement.Parameters.GetEnumerator
                ' Reached only for "Instance", since "Either" always takes the branch above. Every
                ' instance parameter is walked, skipping any without an Id or Definition.
                While piCurrentElementInstanceParameters.MoveNext
                    Dim pCurrentParameter As Parameter = piCurrentElementInstanceParameters.Current
                    If pCurrentParameter.Id Is Nothing Then
                        Continue While
                    End If
                    If pCurrentParameter.Definition Is Nothing Then
                        Continue While
                    End If
                    ' The first parameter whose Definition.Name equals the requested name exactly
                    ' (case-sensitive) and is not one of the two excluded ids ends the search,
                    ' even if its formatted value is empty.
                    If pCurrentParameter.Id.ToString <> "-1006601" And pCurrentParameter.Id.ToString <> "-1007101" And pCurrentParameter.Definition.Name = ParameterName Then
                        GetParameterValuebyName = ReturnParameterValue(pCurrentParameter, MyDoc, AddApostropheToNumberStringStartingWithZero)
                        Exit While
                    End If
                End While
            End If

        End If

        ' The type search runs whenever the result is still empty. For "Type" that is always; for
        ' "Either" it is whenever the earlier stages produced no text, even if a special case set
        ' the flag. An "Instance" request never reads the type.
        If GetParameterValuebyName = "" Then
            If InstanceTypeEither = "Type" Or InstanceTypeEither = "Either" Then
                'do type search
                Dim curElType As ParameterSetIterator = GetTypeParameterSetIterator(currentElement, MyDoc)
                ' When GetTypeParameterSetIterator returns Nothing, no type parameter is read and
                ' the result stays "".
                If curElType IsNot Nothing Then
                    While curElType.MoveNext
                        Dim pCurrentParameter As Parameter = curElType.Current
                        If pCurrentParameter.Definition Is Nothing Then
                            Continue While
                        End If

                        ' The first type parameter whose definition name matches exactly wins, and
                        ' the search stops there even if ReturnParameterValue gives an empty
                        ' string.
                        If pCurrentParameter.Definition.Name = ParameterName Then
                            GetParameterValuebyName = ReturnParameterValue(pCurrentParameter, MyDoc, AddApostropheToNumberStringStartingWithZero)
                            Exit While
                        End If
                    End While
                End If
            End If
        End If

        ' The returned value is whatever the last stage that ran assigned, or "" if none matched.
        Return GetParameterValuebyName
    End Function

End Class
