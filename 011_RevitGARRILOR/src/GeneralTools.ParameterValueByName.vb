' Reads one named parameter from a Revit element and returns it as text, with the caller choosing
' an instance lookup, a type lookup or either. A few electrical names are answered first from the
' View or ElectricalSystem object itself: view name, circuit number, panel name, apparent load,
' and the circuit-prefixed load name, rating and frame. Each of these sets a found flag. If no
' special case claims the name, the element's own parameters are searched. If the text is still
' empty, the type's parameters are searched. ReturnParameterValue turns each Parameter into text,
' and GetTypeParameterSetIterator supplies the type parameters.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Architecture
Imports System.Collections.Generic

Imports System.Math
Imports Autodesk.Revit.UI.Selection
Imports System.Security.Principal

Partial Public Class GeneralTools

    ''' <summary>
    ''' InstanceTypeEither is matched exactly against "Instance", "Type" or "Either". Any other
    ''' value skips every branch and returns "". A Nothing element also returns "".
    ''' </summary>
    Public Function GetParameterValuebyName(currentElement As Element, ParameterName As String, MyDoc As Document, InstanceTypeEither As String) As String
        If currentElement Is Nothing Then
            Return ""
        End If

        ' An empty ReturnValue is what later steps read as "nothing found yet". A parameter whose
        ' real value is empty text therefore cannot be told apart from a missing one.
        Dim ReturnValue As String = ""

        '-1140103  Circuit Number
        '-1140104  Panel Name
        '-1140004  Apparent Load
        '-1140089  Load Name
        '-1140038  Rating
        '-1140154  Frame
        Dim constCircuitNumber As String = LabelUtils.GetLabelFor(CType(-1140103, BuiltInParameter))
        ' LabelUtils gives the display names in the running Revit language, so the special names
        ' below match whatever the user sees. Both sides are lowercased before each comparison.
        Dim constPanelName As String = LabelUtils.GetLabelFor(CType(-1140104, BuiltInParameter))
        Dim constApparentLoad As String = LabelUtils.GetLabelFor(CType(-1140004, BuiltInParameter))
        Dim constLoadName As String = LabelUtils.GetLabelFor(CType(-1140089, BuiltInParameter))
        Dim constRating As String = LabelUtils.GetLabelFor(CType(-1140038, BuiltInParameter))
        Dim constFrame As String = LabelUtils.GetLabelFor(CType(-1140154, BuiltInParameter))


        ' The flag only stops the generic instance search. The type search further down keys on
        ' ReturnValue being empty, so it can still run after a special case has set this flag.
        Dim foundParameter As Boolean = False

        ' Special names are handled only for instance or either lookups. A "Type" lookup goes
        ' straight to the type parameter search.
        If (InstanceTypeEither = "Instance") Or (InstanceTypeEither = "Either") Then

            ' Only view templates are answered here, with a prefix added to the name. Ordinary
            ' views leave the flag false, so their name is read like any other parameter below.
            If ParameterName.ToLower = "view name" Then
                Dim aView As View = TryCast(currentElement, View)

                If aView IsNot Nothing Then

                    Try
                        If aView.IsTemplate Then
                            ReturnValue = "[VIEW TEMPLATE] " & aView.Name
                            foundParameter = True
                        End If
                    Catch ex As Exception
                        Dim globalstring = ""
                    End Try

                End If


            End If

            ' The "circuit." prefix keeps these names apart from same-named parameters on the
            ' element. If the label is "Load Name", the caller must pass "circuit.load name" in
            ' any letter case.
            If ParameterName.ToLower = "circuit." & constLoadName.ToLower Then
                Dim thisPowerCircuit As ElectricalSystem = TryCast(currentElement, ElectricalSystem)

                If thisPowerCircuit IsNot Nothing Then
                    ' Only circuit and spare types are answered, and any other circuit type falls
                    ' through to the generic lookup. The flag is set even if reading LoadName
                    ' throws, so the result then stays empty and only the type search can fill it.
                    If thisPowerCircuit.CircuitType = Electrical.CircuitType.Circuit Or thisPowerCircuit.CircuitType = Electrical.CircuitType.Spare Then
                        Try
                            ReturnValue = thisPowerCircuit.LoadName
                        Catch ex As Exception
                        End Try
                        foundParameter = True
                    End If
                End If

                Dim thisEquipment As FamilyInstance = TryCast(currentElement, FamilyInstance)

                If thisEquipment IsNot Nothing Then
                    ' MEPModel and ElectricalSystems are held as Object here, so the
                    ' ElectricalSystems member is resolved by late binding at run time.
                    Dim workingModel As Object = thisEquipment.MEPModel
                    If workingModel IsNot Nothing Then
                        Dim myElectricalSystems As Object = workingModel.ElectricalSystems
                        If myElectricalSystems IsNot Nothing Then
                            ' The first system enumerated whose base equipment is a different
                            ' element is taken. For a panel, the circuits it supplies have the
                            ' panel itself as base equipment and are skipped. This leaves the
                            ' circuit that feeds it from upstream.
                            For Each currSystem As ElectricalSystem In myElectricalSystems
                                Try
                                    If currSystem.BaseEquipment IsNot Nothing Then
                                        If currSystem.BaseEquipment.Id <> thisEquipment.Id Then
                                            ReturnValue = currSystem.LoadName
                                            foundParameter = True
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

            ' For rating, every FamilyInstance is searched through the typed GetElectricalSystems,
            ' and the circuit type is not checked. An ElectricalSystem is read directly only when
            ' the element is not a FamilyInstance. The outer Try means any failure simply leaves
            ' the value empty.
            If ParameterName.ToLower = "circuit." & constRating.ToLower Then
                Try
                    Dim thisEquipment As FamilyInstance = TryCast(currentElement, FamilyInstance)

                    If thisEquipment IsNot Nothing Then
                        Dim workingModel As MEPModel = thisEquipment.MEPModel
                        If workingModel IsNot Nothing Then
                            Dim myElectricalSystems As HashSet(Of ElectricalSystem) = workingModel.GetElectricalSystems
                            If myElectricalSystems IsNot Nothing Then
                                For Each currSystem As ElectricalSystem In myElectricalSystems
                                    Try
                                        If currSystem.BaseEquipment IsNot Nothing Then
                                            If currSystem.BaseEquipment.Id <> thisEquipment.Id Then
                                                ' Rating is numeric and becomes a string through
                                                ' implicit conversion on assignment.
                                                ReturnValue = currSystem.Rating
                                                foundParameter = True
                                                Exit For
                                            End If
                                        End If
                                    Catch ex As Exception
                                    End Try

                                Next
                            End If
                        End If
                    Else
                        Dim thisPowerCircuit As ElectricalSystem = TryCast(currentElement, ElectricalSystem)
                        If thisPowerCircuit IsNot Nothing Then
                            ReturnValue = thisPowerCircuit.Rating
                            foundParameter = True
                        End If
                    End If
                Catch ex As Exception

                End Try
            End If

            ' Frame follows the same path as rating: the feeding circuit for a family instance, or
            ' the circuit's own value otherwise.
            If ParameterName.ToLower = "circuit." & constFrame.ToLower Then

                Try
                    Dim thisEquipment As FamilyInstance = TryCast(currentElement, FamilyInstance)

                    If thisEquipment IsNot Nothing Then
                        Dim workingModel As MEPModel = thisEquipment.MEPModel
                        If workingModel IsNot Nothing Then
                            Dim myElectricalSystems As HashSet(Of ElectricalSystem) = workingModel.GetElectricalSystems
                            If myElectricalSystems IsNot Nothing Then
                                For Each currSystem As ElectricalSystem In myElectricalSystems
                                    Try
                                        If currSystem.BaseEquipment IsNot Nothing Then
                                            If currSystem.BaseEquipment.Id <> thisEquipment.Id Then
                                                ReturnValue = currSystem.Frame
                                                foundParameter = True
                                                Exit For
                                            End If
                                        End If
                                    Catch ex As Exception
                                    End Try

                                Next
                            End If
                        End If

                    Else
                        Dim thisPowerCircuit As ElectricalSystem = TryCast(currentElement, ElectricalSystem)
                        If thisPowerCircuit IsNot Nothing Then
                            ReturnValue = thisPowerCircuit.Frame
                            foundParameter = True
                        End If
                    End If
                Catch ex As Exception

                End Try

            End If

            ' For an element that is not a circuit, only the category tagged as electrical
            ' fixtures looks up its feeding circuit. Elements of other categories fall through to
            ' the generic parameter search.
            If ParameterName.ToLower = constCircuitNumber.ToLower Then
                Dim thisPowerCircuit As ElectricalSystem = TryCast(currentElement, ElectricalSystem)

                If thisPowerCircuit IsNot Nothing Then
                    If thisPowerCircuit.CircuitType = Electrical.CircuitType.Circuit Or thisPowerCircuit.CircuitType = Electrical.CircuitType.Spare Then
                        Try
                            ReturnValue = thisPowerCircuit.CircuitNumber
                        Catch ex As Exception
                        End Try

                        foundParameter = True
                    End If
                Else
                    Try
                        If currentElement.Category IsNot Nothing Then
                            ' The category is identified by comparing its id as an integer.
                            If currentElement.Category.Id.IntegerValue = -2001040 Then 'Electrical Fixtures
                                Dim thisEquipment As FamilyInstance = TryCast(currentElement, FamilyInstance)

                                If thisEquipment IsNot Nothing Then
                                    Dim workingModel As Object = thisEquipment.MEPModel
                                    If workingModel IsNot Nothing Then
                                        Dim myElectricalSystems As Object = workingModel.ElectricalSystems
                                        If myElectricalSystems IsNot Nothing Then
                                            ' This uses the same late-bound walk and the same rule
                                            ' for skipping circuits the element supplies as in the
                                            ' load name branch.
                                            For Each currSystem As ElectricalSystem In myElectricalSystems
                                                Try
                                                    If currSystem.BaseEquipment IsNot Nothing Then
                                                        If currSystem.BaseEquipment.Id <> thisEquipment.Id Then
                                                            ReturnValue = currSystem.CircuitNumber
                                                            foundParameter = True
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

            ' Panel name uses the same split as circuit number. A circuit reads its own value, and
            ' an electrical fixture reads the value of the first circuit feeding it.
            If ParameterName.ToLower = constPanelName.ToLower Then
                Dim thisPowerCircuit As ElectricalSystem = TryCast(currentElement, ElectricalSystem)

                If thisPowerCircuit IsNot Nothing Then
                    If thisPowerCircuit.CircuitType = Electrical.CircuitType.Circuit Or thisPowerCircuit.CircuitType = Electrical.CircuitType.Spare Then
                        Try
                            ReturnValue = thisPowerCircuit.PanelName
                        Catch ex As Exception
                        End Try

                        foundParameter = True
                    End If
                Else
                    Try
                        If currentElement.Category IsNot Nothing Then
                            If currentElement.Category.Id.IntegerValue = -2001040 Then 'Electrical Fixtures
                                Dim thisEquipment As FamilyInstance = TryCast(currentElement, FamilyInstance)

                                If thisEquipment IsNot Nothing Then
                                    Dim workingModel As Object = thisEquipment.MEPModel
                                    If workingModel IsNot Nothing Then
                                        Dim myElectricalSystems As Object = workingModel.ElectricalSystems
                                        If myElectricalSystems IsNot Nothing Then
                                            ' The first feeding circuit enumerated provides the
                                            ' panel name. Any exception on one system skips that
                                            ' system and moves to the next.
                                            For Each currSystem As ElectricalSystem In myElectricalSystems
                                                Try
                                                    If currSystem.BaseEquipment IsNot Nothing Then
                                                        If currSystem.BaseEquipment.Id <> thisEquipment.Id Then
                                                            ReturnValue = currSystem.PanelName
                                                            foundParameter = True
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

            ' Apparent load is answered only for circuit or spare types. For other elements it
            ' comes from the generic search.
            If ParameterName.ToLower = constApparentLoad.ToLower Then
                Dim thisPowerCircuit As ElectricalSystem = TryCast(currentElement, ElectricalSystem)

                If thisPowerCircuit IsNot Nothing Then
                    If thisPowerCircuit.CircuitType = Electrical.CircuitType.Circuit Or thisPowerCircuit.CircuitType = Electrical.CircuitType.Spare Then
                        Dim p As Double
                        Try

                            ' Val turns the load into a Double, which is divided by 10.76391 and
                            ' rounded to a whole number. For example, 5381.955 becomes 500 and is
                            ' returned as "500". Math.Round with no mode rounds exact halves to
                            ' the even neighbour.
                            p = CDbl(CStr(Math.Round(Val(thisPowerCircuit.ApparentLoad) / 10.76391, 0)))

                            ReturnValue = CStr(p)
                        Catch ex As Exception
                        End Try

                        ' The flag is set even when the conversion throws. In that case
                        ' ReturnValue stays empty and the type search still gets a chance.
                        foundParameter = True
                    End If
                End If
            End If

        End If


        ' An "Either" lookup uses GetParameters, which returns every parameter carrying that name.
        ' The first one that gives non-empty text wins, and any later matches are ignored.
        If InstanceTypeEither = "Either" Then 'Instance and types parameters
            If Not foundParameter Then

                Dim paramList As New List(Of Parameter)
                paramList = currentElement.GetParameters(ParameterName)

                Dim Param As Parameter

                For Each Param In paramList
                    ' Ids are compared in their text form, so both excluded ids are skipped
                    ' whatever their value.
                    If Param.Id.ToString <> "-1006601" And Param.Id.ToString <> "-1007101" Then ' Except for type comments and type mark
                        ReturnValue = ReturnParameterValue(Param, MyDoc)
                        If ReturnValue <> "" Then
                            Exit For
                        End If
                    End If
                Next

            End If
        ElseIf (InstanceTypeEither = "Instance") Or (InstanceTypeEither = "Either") Then 'Instance parameters

            If Not foundParameter Then

                ' Every instance parameter is walked with the set iterator. Entries without an Id
                ' or a Definition are skipped, since both are read in the test below.
                Dim iter As ParameterSetIterator = currentElement.Parameters.GetEnumerator

                While (iter.MoveNext())
                    Dim param As Parameter = iter.Current

                    If param.Id Is Nothing Then
                        Continue While
                    End If
                    If param.Definition Is Nothing Then
                        Continue While
                    End If
                    ' The name comparison here is exact and case-sensitive. The first match ends
                    ' the loop even if its value comes back empty.
                    If param.Id.ToString <> "-1006601" And param.Id.ToString <> "-1007101" And param.Definition.Name = ParameterName Then 'Except for type comments and type mark

                        ReturnValue = ReturnParameterValue(param, MyDoc)
                        Exit While


                    End If

                End While

            End If

        End If


        ' This last stage keys only on the text being empty. It therefore also runs when a special
        ' case matched but produced no text.
        If ReturnValue = "" Then
            If InstanceTypeEither = "Type" Or InstanceTypeEither = "Either" Then
                ' If GetTypeParameterSetIterator gives no iterator, the method returns "" at once.
                Dim iter As ParameterSetIterator = GetTypeParameterSetIterator(currentElement, MyDoc)
                If iter Is Nothing Then
                    Return ""
                End If

                While (iter.MoveNext())
                    Dim param As Parameter = iter.Current


                    ' UCase on both sides makes the type search case-insensitive, unlike the
                    ' instance loop above. The first matching name wins even if its value is
                    ' empty.
                    If UCase(param.Definition.Name) = UCase(ParameterName) Then
                        ReturnValue = ReturnParameterValue(param, MyDoc)

                        Exit While


                    End If


                End While
            End If
        End If

        ' The result is an empty string when nothing matched, never Nothing.
        Return ReturnValue
    End Function


End Class
