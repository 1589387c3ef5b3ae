' Turns Revit parameter values into display strings and gathers parameter data for the schedule
' form. Two parallel converters handle element parameters and family-document parameters,
' branching on storage type: doubles are converted out of internal units, element ids become
' element names or "ID:[n]" labels, integers named workset, discipline, detail level or underlay
' orientation become names, and strings pass through. Both converters swallow failures and return
' whatever text was built, which is empty by default. The remaining helpers read the form's
' document field MyDoc: one opens an instance's family to list each family parameter's GUID and
' formula, and the other rebuilds CurrentParameterList from the schedules chosen in
' ListBoxSchedules and toggles NoFoundParametersLabel.
Imports Autodesk.Revit.DB
Partial Public Class PSched2
    Inherits System.Windows.Forms.Form

#Region "Get Info from Revit File Methods"
    ''' <summary>
    ''' Converts an element parameter to display text, choosing a branch by its storage type. Output
    ''' starts empty, and the outer Catch discards any exception, so an unreadable parameter yields
    ''' "" or the partial text set before the failure rather than an error.
    ''' </summary>
    Public Function ReturnParameterValue(ByVal ParameterToReturn As Parameter, ByVal MyDoc As Document) As String
        Dim Output As String = ""
        Try
            Select Case ParameterToReturn.StorageType
                Case StorageType.Double
                    Dim dValue As Double = ParameterToReturn.AsDouble
                    Dim dUnits As Double
                    ' A double parameter with no value set gives an empty string instead of the 0
                    ' that AsDouble would return.
                    If Not ParameterToReturn.HasValue Then
                        Output = ""
                    Else
                        Try
                            ' Revit keeps doubles in internal units (feet for lengths), and this
                            ' converts to the unit the parameter reports. For example, an internal
                            ' 10.0 on a metre-based length gives 3.048. If the conversion throws,
                            ' for instance when the parameter has no unit type, the Catch falls
                            ' back to the raw internal number as text.
                            dUnits = UnitUtils.ConvertFromInternalUnits(dValue, ParameterToReturn.GetUnitTypeId)
                            ' The Double is turned into a String by VB implicit conversion, which
                            ' formats it with the current culture, so the decimal separator
                            ' follows the user's locale.
                            Output = dUnits
                        Catch
                            Output = ParameterToReturn.AsDouble.ToString
                        End Try
                    End If
                Case StorageType.ElementId
                    Try
                        Dim displayUnitsParam As Boolean = False

                        ' Parameters whose lowercase name equals one of these, or contains "load
                        ' classification", "phase" or "material", show only the referenced
                        ' element's name. Every other id parameter is prefixed with its id. For
                        ' example, a reference to element 311 named "Level 1" yields "Level 1"
                        ' here but "ID:[311] Level 1" in the Else branch.
                        If displayUnitsParam _
                                    Or ParameterToReturn.Definition.Name.ToLower = "level" _
                                     Or ParameterToReturn.Definition.Name.ToLower = "reference level" _
                                     Or ParameterToReturn.Definition.Name.ToLower = "upper limit" _
                                     Or ParameterToReturn.Definition.Name.ToLower = "base level" _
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
                                     Or ParameterToReturn.Definition.Name.ToLower.Contains("material") Then
                            Dim ReturnElement As Element = MyDoc.GetElement(ParameterToReturn.AsElementId)

                            ' When the id resolves to no element in MyDoc, the bare integer is
                            ' shown instead, e.g. "311".
                            If ReturnElement Is Nothing Then
                                Output = ParameterToReturn.AsElementId.IntegerValue.ToString
                            Else
                                Output = ReturnElement.Name
                            End If
                        Else
                            Dim ReturnElement As Element = MyDoc.GetElement(ParameterToReturn.AsElementId)

                            If ReturnElement Is Nothing Then
                                ' An unresolved id still gets the prefix, e.g. "ID:[311]", with no
                                ' name after it.
                                Output = "ID:[" & ParameterToReturn.AsElementId.IntegerValue.ToString & "]"
                            Else
                                Output = "ID:[" & ParameterToReturn.AsElementId.IntegerValue.ToString & "] " & ReturnElement.Name
                            End If
                        End If
                        ' An unset reference is ElementId.InvalidElementId, whose integer is -1,
                        ' so both output formats for that case collapse to "none". The test needs
                        ' an exact match, so names that merely contain "-1" are unaffected.
                        If Output = "-1" Or Output = "ID:[-1]" Then
                            Output = "none"
                        End If
                    Catch ex As Exception
                        ' If looking up or naming the element throws, the bare id label without a
                        ' name is used.
                        Output = "ID:[" & ParameterToReturn.AsElementId.IntegerValue.ToString & "]"
                    End Try
                Case StorageType.Integer
                    ' Integer values default to their decimal text. The name checks below replace
                    ' it only when a known code or workset id matches, so unrecognised numbers
                    ' pass through unchanged.
                    Output = ParameterToReturn.AsInteger.ToString
                    ' For a workset parameter the integer is a workset id. Worksets are searched
                    ' by kind in a fixed order (user, standard, view, other, family), and the
                    ' first workset whose id matches supplies the name. GotName skips the later
                    ' searches, and if nothing matches, Output keeps the numeric text.
                    If ParameterToReturn.Definition.Name.ToLower = "workset" Then
                        Dim GotName = False
                        Dim collectorWorksetPreviews As FilteredWorksetCollector
                        collectorWorksetPreviews = New FilteredWorksetCollector(MyDoc)
                        collectorWorksetPreviews.OfKind(WorksetKind.UserWorkset)

                        For Each workset As Workset In collectorWorksetPreviews
                            ' grab all the previews
                            If workset.Kind = WorksetKind.UserWorkset Then
                                If ParameterToReturn.AsInteger = workset.Id.IntegerValue Then
                                    Output = workset.Name
                                    GotName = True
                                    Exit For
                                End If
                            End If
                        Next

                        If Not GotName Then
                            ' A new collector is built for each kind so that the earlier kind
                            ' filter does not carry over. This block runs only when no user
                            ' workset matched.
                            collectorWorksetPreviews = New FilteredWorksetCollector(MyDoc)
                            collectorWorksetPreviews.OfKind(WorksetKind.StandardWorkset)

                            For Each workset As Workset In collectorWorksetPreviews
                                ' grab all the previews
                                If workset.Kind = WorksetKind.StandardWorkset Then
                                    If ParameterToReturn.AsInteger = workset.Id.IntegerValue Then
                                        Output = workset.Name
                                        GotName = True
                                        Exit For
                                    End If
                                End If
                            Next
                        End If
                        If Not GotName Then
                            collectorWorksetPreviews = New FilteredWorksetCollector(MyDoc)
                            collectorWorksetPreviews.OfKind(WorksetKind.ViewWorkset)

                            For Each workset As Workset In collectorWorksetPreviews
                                ' grab all the previews
                                If workset.Kind = WorksetKind.ViewWorkset Then
                                    If ParameterToReturn.AsInteger = workset.Id.IntegerValue Then
                                        Output = workset.Name
                                        GotName = True
                                        Exit For
                                    End If
                                End If
                            Next
                        End If
                        If Not GotName Then
                            collectorWorksetPreviews = New FilteredWorksetCollector(MyDoc)
                            collectorWorksetPreviews.OfKind(WorksetKind.OtherWorkset)

                            For Each workset As Workset In collectorWorksetPreviews
                                ' grab all the previews
                                If workset.Kind = WorksetKind.OtherWorkset Then
                                    If ParameterToReturn.AsInteger = workset.Id.IntegerValue Then
                                        Output = workset.Name
                                        GotName = True
                                        Exit For
                                    End If
                                End If
                            Next
                        End If
                        If Not GotName Then
                            collectorWorksetPreviews = New FilteredWorksetCollector(MyDoc)
                            collectorWorksetPreviews.OfKind(WorksetKind.FamilyWorkset)

                            For Each workset As Workset In collectorWorksetPreviews
                                ' grab all the previews
                                If workset.Kind = WorksetKind.FamilyWorkset Then
                                    If ParameterToReturn.AsInteger = workset.Id.IntegerValue Then
                                        Output = workset.Name
                                        GotName = True
                                        Exit For
                                    End If
                                End If
                            Next
                        End If
                    ElseIf ParameterToReturn.Definition.Name.ToLower = "discipline" Then
                        ' Maps the discipline codes in this table to labels. For example, "4"
                        ' becomes "Mechanical" and "4095" becomes "Coordination". Any other value
                        ' stays numeric.
                        If Output = "1" Then
                            Output = "Architectural"
                        ElseIf Output = "2" Then
                            Output = "Structural"
                        ElseIf Output = "4" Then
                            Output = "Mechanical"
                        ElseIf Output = "8" Then
                            Output = "Electrical"
                        ElseIf Output = "16" Then
                            Output = "Plumbing"
                        ElseIf Output = "4095" Then
                            Output = "Coordination"
                        End If
                    ElseIf ParameterToReturn.Definition.Name.ToLower = "detail level" Then
                        ' Detail level codes 1 to 3 become Coarse, Medium and Fine. For example,
                        ' "2" gives "Medium"; other values stay numeric.
                        If Output = "1" Then
                            Output = "Coarse"
                        ElseIf Output = "2" Then
                            Output = "Medium"
                        ElseIf Output = "3" Then
                            Output = "Fine"
                        End If
                    ElseIf ParameterToReturn.Definition.Name.ToLower = "underlay orientation" Then
                        ' Underlay orientation 0 becomes "Plan" and 1 becomes "Reflected Ceiling
                        ' Plan"; anything else stays numeric.
                        If Output = "0" Then
                            Output = "Plan"
                        ElseIf Output = "1" Then
                            Output = "Reflected Ceiling Plan"
                        End If
                    End If
                Case StorageType.String
                    ' String parameters are returned exactly as stored, without any lookup or
                    ' formatting.
                    Output = ParameterToReturn.AsString
                Case StorageType.None
                    ' A parameter with no storage type has no typed accessor, so its formatted
                    ' value string is used.
                    Output = ParameterToReturn.AsValueString
            End Select
        Catch ex As Exception
            ' Any exception ends the conversion here. Output keeps whatever it held before the
            ' failure, usually "".
            Dim Out2 As String = ""
        End Try
        Return Output
    End Function
    ''' <summary>
    ''' Performs the same conversion as ReturnParameterValue, but for a parameter of a family
    ''' document, read through the family manager's current type instead of an element. When the
    ''' document has no current type, the result is "".
    ''' </summary>
    Public Function ReturnFamilyParameterValue(ByVal ParameterToReturn As FamilyParameter, ByVal MyDoc As Document) As String
        Dim Output As String = ""
        Dim famType = MyDoc.FamilyManager.CurrentType

        If Not famType Is Nothing Then

            Try
                Select Case ParameterToReturn.StorageType
                    Case StorageType.Double
                        ' famType.AsDouble returns a nullable. Reading .Value when the current
                        ' type holds no value throws before the HasValue test runs, and the outer
                        ' handler then leaves Output as "".
                        Dim dValue As Double = famType.AsDouble(ParameterToReturn).Value
                        Dim dUnits As Double
                        If Not famType.AsDouble(ParameterToReturn).HasValue Then
                            Output = ""
                        Else
                            Try
                                ' This conversion and its fallback match the element version. The
                                ' fallback writes the nullable's text of the internal value.
                                dUnits = UnitUtils.ConvertFromInternalUnits(dValue, ParameterToReturn.GetUnitTypeId)
                                Output = dUnits
                            Catch
                                Output = famType.AsDouble(ParameterToReturn).ToString
                            End Try
                        End If
                    Case StorageType.ElementId
                        Try
                            Dim displayUnitsParam As Boolean = False

                            ' Uses the same name list and output formats as the element version:
                            ' listed names give the bare element name, and all others give "ID:[n]
                            ' name".
                            If displayUnitsParam _
                                    Or ParameterToReturn.Definition.Name.ToLower = "level" _
                                     Or ParameterToReturn.Definition.Name.ToLower = "reference level" _
                                     Or ParameterToReturn.Definition.Name.ToLower = "upper limit" _
                                     Or ParameterToReturn.Definition.Name.ToLower = "base level" _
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
                                     Or ParameterToReturn.Definition.Name.ToLower.Contains("material") Then
                                Dim ReturnElement As Element = MyDoc.GetElement(famType.AsElementId(ParameterToReturn))
                                Dim IET As Integer

                                ' An id that resolves to no element is shown as its bare integer.
                                If ReturnElement Is Nothing Then
                                    IET = famType.AsElementId(ParameterToReturn).IntegerValue
                                    Output = IET.ToString
                                Else
                                    Output = ReturnElement.Name
                                End If
                            Else
                                Dim ReturnElement As Element = MyDoc.GetElement(famType.AsElementId(ParameterToReturn))
                                Dim IET As Integer

                                ' An unresolved id keeps the prefix but has no name after it.
                                If ReturnElement Is Nothing Then
                                    IET = famType.AsElementId(ParameterToReturn).IntegerValue
                                    Output = "ID:[" & IET.ToString & "]"
                                Else
                                    IET = famType.AsElementId(ParameterToReturn).IntegerValue
                                    Output = "ID:[" & IET.ToString & "] " & ReturnElement.Name
                                End If
                            End If
                            ' InvalidElementId (-1) in either format becomes "none".
                            If Output = "-1" Or Output = "ID:[-1]" Then
                                Output = "none"
                            End If
                        Catch ex As Exception
                            ' On failure, this falls back to the bare id label without a name.
                            Dim IET As Integer
                            IET = famType.AsElementId(ParameterToReturn).IntegerValue
                            Output = "ID:[" & IET.ToString & "]"
                        End Try
                    Case StorageType.Integer
                        ' This is a nullable integer. When the current type holds no value,
                        ' ToString yields "", so Output starts empty. The equality tests against
                        ' workset ids then evaluate to Nothing, which If treats as false, so no
                        ' name is assigned.
                        Dim nullInt As Nullable(Of Integer)

                        nullInt = famType.AsInteger(ParameterToReturn)
                        Output = nullInt.ToString
                        ' The workset search follows the same kind order and first-match rule as
                        ' the element version. Output stays numeric text when no workset id
                        ' matches.
                        If ParameterToReturn.Definition.Name.ToLower = "workset" Then
                            Dim GotName = False
                            Dim collectorWorksetPreviews As FilteredWorksetCollector
                            collectorWorksetPreviews = New FilteredWorksetCollector(MyDoc)
                            collectorWorksetPreviews.OfKind(WorksetKind.UserWorkset)

                            For Each workset As Workset In collectorWorksetPreviews
                                ' grab all the previews
                                If workset.Kind = WorksetKind.UserWorkset Then
                                    Dim IET As Integer

                                    nullInt = famType.AsInteger(ParameterToReturn)
                                    IET = workset.Id.IntegerValue

                                    If nullInt = IET Then
                                        Output = workset.Name
                                        GotName = True
                                        Exit For
                                    End If
                                End If
                            Next

                            If Not GotName Then
                                ' A fresh collector is used for each kind. This block runs only
                                ' when no user workset matched.
                                collectorWorksetPreviews = New FilteredWorksetCollector(MyDoc)
                                collectorWorksetPreviews.OfKind(WorksetKind.StandardWorkset)

                                For Each workset As Workset In collectorWorksetPreviews
                                    ' grab all the previews
                                    If workset.Kind = WorksetKind.StandardWorkset Then
                                        Dim IET As Integer

                                        nullInt = famType.AsInteger(ParameterToReturn)
                                        IET = workset.Id.IntegerValue

                                        If nullInt = IET Then
                                            Output = workset.Name
                                            GotName = True
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                            If Not GotName Then
                                collectorWorksetPreviews = New FilteredWorksetCollector(MyDoc)
                                collectorWorksetPreviews.OfKind(WorksetKind.ViewWorkset)

                                For Each workset As Workset In collectorWorksetPreviews
                                    ' grab all the previews
                                    If workset.Kind = WorksetKind.ViewWorkset Then
                                        Dim IET As Integer

                                        nullInt = famType.AsInteger(ParameterToReturn)
                                        IET = workset.Id.IntegerValue

                                        If nullInt = IET Then
                                            Output = workset.Name
                                            GotName = True
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                            If Not GotName Then
                                collectorWorksetPreviews = New FilteredWorksetCollector(MyDoc)
                                collectorWorksetPreviews.OfKind(WorksetKind.OtherWorkset)

                                For Each workset As Workset In collectorWorksetPreviews
                                    ' grab all the previews
                                    If workset.Kind = WorksetKind.OtherWorkset Then
                                        Dim IET As Integer

                                        nullInt = famType.AsInteger(ParameterToReturn)
                                        IET = workset.Id.IntegerValue

                                        If nullInt = IET Then
                                            Output = workset.Name
                                            GotName = True
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                            If Not GotName Then
                                collectorWorksetPreviews = New FilteredWorksetCollector(MyDoc)
                                collectorWorksetPreviews.OfKind(WorksetKind.FamilyWorkset)

                                For Each workset As Workset In collectorWorksetPreviews
                                    ' grab all the previews
                                    If workset.Kind = WorksetKind.FamilyWorkset Then
                                        Dim IET As Integer

                                        nullInt = famType.AsInteger(ParameterToReturn)
                                        IET = workset.Id.IntegerValue

                                        If nullInt = IET Then
                                            Output = workset.Name
                                            GotName = True
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                        ElseIf ParameterToReturn.Definition.Name.ToLower = "discipline" Then
                            ' These are the same discipline code-to-label mappings as the element
                            ' version. Unlisted codes stay numeric.
                            If Output = "1" Then
                                Output = "Architectural"
                            ElseIf Output = "2" Then
                                Output = "Structural"
                            ElseIf Output = "4" Then
                                Output = "Mechanical"
                            ElseIf Output = "8" Then
                                Output = "Electrical"
                            ElseIf Output = "16" Then
                                Output = "Plumbing"
                            ElseIf Output = "4095" Then
                                Output = "Coordination"
                            End If
                        ElseIf ParameterToReturn.Definition.Name.ToLower = "detail level" Then
                            ' Detail level codes map as in the element version.
                            If Output = "1" Then
                                Output = "Coarse"
                            ElseIf Output = "2" Then
                                Output = "Medium"
                            ElseIf Output = "3" Then
                                Output = "Fine"
                            End If
                        ElseIf ParameterToReturn.Definition.Name.ToLower = "underlay orientation" Then
                            ' Underlay orientation codes map as in the element version.
                            If Output = "0" Then
                                Output = "Plan"
                            ElseIf Output = "1" Then
                                Output = "Reflected Ceiling Plan"
                            End If
                        End If
                    Case StorageType.String
                        ' String values come straight from the current type.
                        Output = famType.AsString(ParameterToReturn)
                    Case StorageType.None
                        ' Parameters with no storage type use the current type's formatted value
                        ' string.
                        Output = famType.AsValueString(ParameterToReturn)
                End Select
            Catch ex As Exception
                ' Exceptions are swallowed, so the caller receives the Output built so far.
                Dim Out2 As String = ""
            End Try
        End If

        Return Output
    End Function
#End Region
#Region "ETC Methods"

    ''' <summary>
    ''' For an element that is a family instance, opens its family and returns one entry per family
    ''' parameter holding the GUID text and formula. The family is opened from the form's MyDoc
    ''' field, not from the element's own document. Elements that are not family instances give an
    ''' empty list.
    ''' </summary>
    Private Function GetFormulaListFromElement(ByVal currentElement As Element) As List(Of FamilyFormulaPair)
        Dim listOut As List(Of FamilyFormulaPair) = New List(Of FamilyFormulaPair)

        Try
            Dim fami As FamilyInstance = TryCast(currentElement, FamilyInstance)
            If Not fami Is Nothing Then
                ' EditFamily opens the family as its own document. It must be closed after
                ' reading, which happens below once the loop ends.
                Dim myFamilyDoc As Document = MyDoc.EditFamily(fami.Symbol.Family)
                Dim famIterator As FamilyParameterSetIterator = myFamilyDoc.FamilyManager.Parameters.GetEnumerator
                Dim myFamilyParameter As FamilyParameter, NewPair As FamilyFormulaPair

                While famIterator.MoveNext
                    myFamilyParameter = famIterator.Current
                    Try
                        Try
                            ' When reading GUID throws, as for a parameter without one, the entry
                            ' records "<Not Shared>" instead, so every parameter still gets an
                            ' entry.
                            NewPair.Guid = myFamilyParameter.GUID.ToString
                        Catch ex As Exception
                            NewPair.Guid = "<Not Shared>"
                        End Try
                        NewPair.Formula = myFamilyParameter.Formula
                        ' A failure on one parameter skips only that parameter; the loop continues
                        ' with the next.
                        listOut.Add(NewPair)
                    Catch ex As Exception
                        Dim qq As String = ""
                    End Try
                End While
                ' Closing with False discards the family document without saving, so reading the
                ' formulas leaves the family unchanged.
                myFamilyDoc.Close(False)
            End If

        Catch ex As Exception
            ' The error is reported in a message box, and the entries collected before the failure
            ' are still returned.
            MsgBox("Error: " & ex.Message)
        End Try

        Return listOut
    End Function
    ''' <summary>
    ''' Rebuilds CurrentParameterList from every schedule selected in ListBoxSchedules, matching
    ''' schedules by name. The lists from each schedule are appended without merging, so a parameter
    ''' found in two selected schedules appears twice.
    ''' </summary>
    Private Sub GetCurrentParameterListFromSelectedSchedules()
        CurrentParameterList.Clear()
        NoFoundParametersLabel.Visible = False
        Try
            Dim ViewSched As ViewSchedule = Nothing, ScheduleName As String
            For Each ScheduleName In ListBoxSchedules.SelectedItems
                ' now we have the schedule name, find the schedule and collect its parameters.
                ViewSched = Nothing
                ' All ViewSchedule elements are collected again for each selected name. The first
                ' one whose Name matches is used, so if two schedules share a name, only the first
                ' returned by the collector counts.
                Dim collectorWorksets As FilteredElementCollector = New FilteredElementCollector(MyDoc)
                Dim Schedules As ICollection(Of Element) = collectorWorksets.WherePasses(New ElementClassFilter(GetType(ViewSchedule))).ToElements()
                For Each TestSchedule As Element In Schedules
                    Dim vs As ViewSchedule = TryCast(TestSchedule, ViewSchedule)
                    If ScheduleName = vs.Name Then
                        ViewSched = vs
                        Exit For
                    End If
                Next
                ' A selected name with no matching schedule is skipped and contributes nothing.
                If Not ViewSched Is Nothing Then
                    Dim ParameterList As New List(Of ParameterInfo)
                    ParameterList = GetAllScheduledSharedParametersFromSchedule(ViewSched)
                    For Each p As ParameterInfo In ParameterList
                        ' A Nothing DataType is replaced with "", so every entry added to
                        ' CurrentParameterList has a non-Nothing DataType.
                        If p.DataType Is Nothing Then p.DataType = ""
                        CurrentParameterList.Add(p)
                    Next
                End If

            Next
            ' The label was hidden at the start and is shown only here, so it reflects just this
            ' rebuild coming up empty.
            If CurrentParameterList.Count = 0 Then
                NoFoundParametersLabel.Visible = True
            End If

        Catch ex As Exception
            ' On an error the message is shown, entries added before the failure stay in the list,
            ' and the label stays hidden.
            MsgBox(ex.Message)
        End Try
    End Sub

#End Region

End Class
