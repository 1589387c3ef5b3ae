' Gathers numeric statistics for a named parameter across the elements in ElementsToModifyList,
' and also handles form events for category filtering and the find/replace option, plus two Revit
' helpers. The statistics handler reads the active document through the shared MyApp and MyDoc
' fields. It then walks type parameters, instance parameters or both, as the radio buttons choose,
' turns each matching value into a Double and reports count, sum, averages, high and low in a
' message box. The category handlers keep CategoryListBox filtered by TextBoxCategoryFilter and
' copy chosen entries into CategoriesToUseListBox before calling RefreshItemList. MoveAtoB shifts
' an element by the difference of two points, and GetSymbolRef maps an instance, floor, group or
' wall to its type.
Imports System.Management.Instrumentation
Imports System.Security.Cryptography
Imports Autodesk.Revit
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.UI

Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Collects every matching parameter value into an array, then computes the statistics in a
    ''' second pass, so the totals cover all selected elements together rather than each element
    ''' separately.
    ''' </summary>
    Private Sub ParamStatsButton_Click(sender As Object, e As EventArgs) Handles ParamStatsButton.Click

        ' Refreshes the shared MyApp and MyDoc fields so the collectors below, and any later
        ' handler, work on the document active at click time.
        MyApp = RevitData.Application

        MyDoc = MyApp.ActiveUIDocument.Document

        Dim ElementsToModify As UIDocument = MyApp.ActiveUIDocument
        Dim UserSelection As ICollection(Of ElementId) = New List(Of ElementId)

        Dim ParamCount As Integer
        Dim paramvalue As Double
        ' Holds one Double per matching parameter. Each write is followed by a ReDim to the new
        ' ParamCount, so the array is always one slot longer than ParamCount, and only indices 0
        ' to ParamCount-1 are read later.
        Dim [ParamArray]() As Double

        Dim paramvaluetotal As Double
        Dim paramvaluenonzero As Double

        Dim paramvalueavg As Double
        Dim paramvalueavgnonzero As Double

        ' ParamCount is still 0 here, so this creates the single slot that the first match is
        ' written into.
        ReDim Preserve [ParamArray](ParamCount)
        For Each currentElement In ElementsToModifyList
            ' In TypeOrInstance mode both this block and the instance block below run for the same
            ' element.
            If RadioButton_TypeOnly.Checked Or RadioButton_TypeOrInstance.Checked Then
                Dim pSetItor As DB.ParameterSetIterator
                ' The iterator can come back as Nothing, for example when the element has no type,
                ' so the loop is guarded.
                pSetItor = GetTypeParameterSetIterator(currentElement, MyDoc)
                If pSetItor IsNot Nothing Then
                    ' The Try inside the loop means an error on one parameter skips only that
                    ' parameter, and the walk goes on to the next one.
                    Do While pSetItor.MoveNext
                        Try
                            Dim currentParam As Parameter = pSetItor.Current
                            If RadioButton_byname.Checked Then
                                ' Exact, case-sensitive name match. The contains mode further down
                                ' ignores case instead.
                                If currentParam.Definition.Name = textbox_byname.Text Then
                                    Try
                                        Select Case currentParam.StorageType
                                            Case StorageType.Double
                                                Try
                                                    ' Doubles are stored in Revit internal units (feet
                                                    ' for lengths), so they are converted to the
                                                    ' parameter's own unit. That way the sum and
                                                    ' averages are in the units the user sees.
                                                    [ParamArray](ParamCount) = Autodesk.Revit.DB.UnitUtils.ConvertFromInternalUnits(currentParam.AsDouble, currentParam.GetUnitTypeId)
                                                Catch ex As Exception
                                                    ' A failed read still stores 0 and is counted below,
                                                    ' so it lowers the plain average but is left out of
                                                    ' the non-zero average.
                                                    [ParamArray](ParamCount) = 0
                                                End Try
                                                ' Advance the count first and then grow the array,
                                                ' which keeps the spare slot ready for the next
                                                ' match.
                                                ParamCount = ParamCount + 1
                                                ReDim Preserve [ParamArray](ParamCount)

                                            Case StorageType.Integer
                                                Try
                                                    [ParamArray](ParamCount) = currentParam.AsInteger
                                                Catch ex As Exception
                                                    [ParamArray](ParamCount) = 0
                                                End Try
                                                ParamCount = ParamCount + 1
                                                ReDim Preserve [ParamArray](ParamCount)

                                            Case StorageType.ElementId
                                                Try
                                                    ' ElementId parameters contribute the numeric id,
                                                    ' which is a reference number rather than a
                                                    ' quantity.
                                                    [ParamArray](ParamCount) = currentParam.AsElementId.IntegerValue
                                                Catch ex As Exception
                                                    [ParamArray](ParamCount) = 0
                                                End Try
                                                ParamCount = ParamCount + 1
                                                ReDim Preserve [ParamArray](ParamCount)

                                            Case StorageType.String
                                                Try
                                                    ' Text is converted with CDbl using the current
                                                    ' culture: "12.5" gives 12.5, while an empty or
                                                    ' non-numeric string throws and is stored as 0
                                                    ' (still counted).
                                                    [ParamArray](ParamCount) = CDbl(currentParam.AsString)
                                                Catch ex As Exception
                                                    [ParamArray](ParamCount) = 0
                                                End Try
                                                ParamCount = ParamCount + 1
                                                ReDim Preserve [ParamArray](ParamCount)

                                            Case Else
                                                Try
                                                    ' Any other storage type, such as None, also goes
                                                    ' through AsString and CDbl and falls back to 0.
                                                    [ParamArray](ParamCount) = CDbl(currentParam.AsString)
                                                Catch ex As Exception
                                                    [ParamArray](ParamCount) = 0
                                                End Try
                                                ParamCount = ParamCount + 1
                                                ReDim Preserve [ParamArray](ParamCount)

                                        End Select
                                    Catch
                                        Try
                                            ' If reading fails outside the per-type Try blocks,
                                            ' the element id and the current FamilyName and
                                            ' TypeName fields are written into CheckString and
                                            ' nothing is added to the array.
                                            CheckString = "ElementID: " & currentElement.Id.IntegerValue.ToString & " Family: " & FamilyName & " Type: " & TypeName
                                        Catch

                                        End Try
                                    End Try
                                End If
                            Else
                                ' Case-insensitive substring match via InStr, whose nonzero
                                ' position counts as True. An empty textbox matches every
                                ' parameter, because InStr with an empty search string returns 1.
                                If InStr(UCase(currentParam.Definition.Name), UCase(textbox_byname.Text)) Then
                                    Try
                                        Select Case currentParam.StorageType
                                            Case StorageType.Double
                                                Try
                                                    [ParamArray](ParamCount) = Autodesk.Revit.DB.UnitUtils.ConvertFromInternalUnits(currentParam.AsDouble, currentParam.GetUnitTypeId)
                                                Catch ex As Exception
                                                    [ParamArray](ParamCount) = 0
                                                End Try
                                                ParamCount = ParamCount + 1
                                                ReDim Preserve [ParamArray](ParamCount)

                                            Case StorageType.Integer
                                                Try
                                                    [ParamArray](ParamCount) = currentParam.AsInteger
                                                Catch ex As Exception
                                                    [ParamArray](ParamCount) = 0
                                                End Try
                                                ParamCount = ParamCount + 1
                                                ReDim Preserve [ParamArray](ParamCount)

                                            Case StorageType.ElementId
                                                Try
                                                    [ParamArray](ParamCount) = currentParam.AsElementId.IntegerValue
                                                Catch ex As Exception
                                                    [ParamArray](ParamCount) = 0
                                                End Try
                                                ParamCount = ParamCount + 1
                                                ReDim Preserve [ParamArray](ParamCount)

                                            Case StorageType.String
                                                Try
                                                    [ParamArray](ParamCount) = CDbl(currentParam.AsString)
                                                Catch ex As Exception
                                                    [ParamArray](ParamCount) = 0
                                                End Try
                                                ParamCount = ParamCount + 1
                                                ReDim Preserve [ParamArray](ParamCount)

                                            Case Else
                                                Try
                                                    [ParamArray](ParamCount) = CDbl(currentParam.AsString)
                                                Catch ex As Exception
                                                    [ParamArray](ParamCount) = 0
                                                End Try
                                                ParamCount = ParamCount + 1
                                                ReDim Preserve [ParamArray](ParamCount)

                                        End Select
                                    Catch
                                        Try
                                            CheckString = "ElementID: " & currentElement.Id.IntegerValue.ToString & " Family: " & FamilyName & " Type: " & TypeName
                                        Catch

                                        End Try
                                    End Try
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                    Loop
                End If
            End If
            ' Instance parameters come from the element itself. In TypeOrInstance mode a name
            ' present on both the type and the instance therefore contributes two values.
            If RadioButton_InstanceOnly.Checked Or RadioButton_TypeOrInstance.Checked Then
                Dim pSetItor As ParameterSetIterator
                ' Same per-parameter handling as the type block above, with the same four match
                ' cases and the same 0 fallback.
                pSetItor = currentElement.Parameters.GetEnumerator
                Do While pSetItor.MoveNext
                    Try
                        Dim currentParam As Parameter = pSetItor.Current
                        If RadioButton_byname.Checked Then
                            If currentParam.Definition.Name = textbox_byname.Text Then
                                Try
                                    Select Case currentParam.StorageType
                                        Case StorageType.Double
                                            Try
                                                [ParamArray](ParamCount) = Autodesk.Revit.DB.UnitUtils.ConvertFromInternalUnits(currentParam.AsDouble, currentParam.GetUnitTypeId)
                                            Catch ex As Exception
                                                [ParamArray](ParamCount) = 0
                                            End Try
                                            ParamCount = ParamCount + 1
                                            ReDim Preserve [ParamArray](ParamCount)

                                        Case StorageType.Integer
                                            Try
                                                [ParamArray](ParamCount) = currentParam.AsInteger
                                            Catch ex As Exception
                                                [ParamArray](ParamCount) = 0
                                            End Try
                                            ParamCount = ParamCount + 1
                                            ReDim Preserve [ParamArray](ParamCount)

                                        Case StorageType.ElementId
                                            Try
                                                [ParamArray](ParamCount) = currentParam.AsElementId.IntegerValue
                                            Catch ex As Exception
                                                [ParamArray](ParamCount) = 0
                                            End Try
                                            ParamCount = ParamCount + 1
                                            ReDim Preserve [ParamArray](ParamCount)

                                        Case StorageType.String
                                            Try
                                                [ParamArray](ParamCount) = CDbl(currentParam.AsString)
                                            Catch ex As Exception
                                                [ParamArray](ParamCount) = 0
                                            End Try
                                            ParamCount = ParamCount + 1
                                            ReDim Preserve [ParamArray](ParamCount)

                                        Case Else
                                            Try
                                                [ParamArray](ParamCount) = CDbl(currentParam.AsString)
                                            Catch ex As Exception
                                                [ParamArray](ParamCount) = 0
                                            End Try
                                            ParamCount = ParamCount + 1
                                            ReDim Preserve [ParamArray](ParamCount)

                                    End Select
                                Catch
                                    Try
                                        CheckString = "ElementID: " & currentElement.Id.IntegerValue.ToString & " Family: " & FamilyName & " Type: " & TypeName
                                    Catch

                                    End Try
                                End Try
                            End If
                        Else
                            If InStr(UCase(currentParam.Definition.Name), UCase(textbox_byname.Text)) Then
                                Try
                                    Select Case currentParam.StorageType
                                        Case StorageType.Double
                                            Try
                                                [ParamArray](ParamCount) = Autodesk.Revit.DB.UnitUtils.ConvertFromInternalUnits(currentParam.AsDouble, currentParam.GetUnitTypeId)
                                            Catch ex As Exception
                                                [ParamArray](ParamCount) = 0
                                            End Try
                                            ParamCount = ParamCount + 1
                                            ReDim Preserve [ParamArray](ParamCount)

                                        Case StorageType.Integer
                                            Try
                                                [ParamArray](ParamCount) = currentParam.AsInteger
                                            Catch ex As Exception
                                                [ParamArray](ParamCount) = 0
                                            End Try
                                            ParamCount = ParamCount + 1
                                            ReDim Preserve [ParamArray](ParamCount)

                                        Case StorageType.ElementId
                                            Try
                                                [ParamArray](ParamCount) = currentParam.AsElementId.IntegerValue
                                            Catch ex As Exception
                                                [ParamArray](ParamCount) = 0
                                            End Try
                                            ParamCount = ParamCount + 1
                                            ReDim Preserve [ParamArray](ParamCount)

                                        Case StorageType.String
                                            Try
                                                [ParamArray](ParamCount) = CDbl(currentParam.AsString)
                                            Catch ex As Exception
                                                [ParamArray](ParamCount) = 0
                                            End Try
                                            ParamCount = ParamCount + 1
                                            ReDim Preserve [ParamArray](ParamCount)

                                        Case Else
                                            Try
                                                [ParamArray](ParamCount) = CDbl(currentParam.AsString)
                                            Catch ex As Exception
                                                [ParamArray](ParamCount) = 0
                                            End Try
                                            ParamCount = ParamCount + 1
                                            ReDim Preserve [ParamArray](ParamCount)

                                    End Select
                                Catch
                                    Try
                                        CheckString = "ElementID: " & currentElement.Id.IntegerValue.ToString & " Family: " & FamilyName & " Type: " & TypeName
                                    Catch

                                    End Try
                                End Try
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                Loop
            End If

        Next


        ' Second pass: sum everything, sum and count the non-zero values separately, and track the
        ' maximum and minimum.
        paramvaluetotal = 0
        paramvaluenonzero = 0

        Dim nonzeros As Integer = 0
        Dim x As Integer
        ' -0.12345 marks "no value seen yet" for both the high and the low. The first value read
        ' replaces it.
        Dim highstart As Double = -0.12345
        Dim lowstart As Double = -0.12345

        ' Loop through each value in the array
        For x = 0 To ParamCount - 1
            ' Only the first ParamCount entries are read, so the trailing spare slot is never
            ' included.
            paramvalue = [ParamArray](x)
            paramvaluetotal = paramvaluetotal + paramvalue
            If paramvalue <> 0 Then
                paramvaluenonzero = paramvaluenonzero + paramvalue
                nonzeros = nonzeros + 1
            End If
            ' Seeding from the first value makes the high and low correct even when every value is
            ' negative.
            If highstart = -0.12345 Then highstart = paramvalue
            If paramvalue > highstart Then highstart = paramvalue
            If lowstart = -0.12345 Then lowstart = paramvalue
            If paramvalue < lowstart Then lowstart = paramvalue
        Next x

        ' Example with the values 4, 0 and 6: total 10, average 10/3 = 3.33, nonzero count 2,
        ' non-zero average 5, high 6, low 0. With no matches both averages fall back to 0 instead
        ' of dividing by zero.
        If ParamCount <> 0 Then
            paramvalueavg = paramvaluetotal / ParamCount
        Else
            paramvalueavg = 0
        End If

        If nonzeros <> 0 Then
            paramvalueavgnonzero = paramvaluenonzero / nonzeros
        Else
            paramvalueavgnonzero = 0
        End If

        ' When nothing matched, the sentinel is still in place and is reported as 0.
        If highstart = -0.12345 Then highstart = 0
        If lowstart = -0.12345 Then lowstart = 0

        Dim messagetext As String
        ' The first count is of selected elements. The second is of matched parameters, which can
        ' be higher when several parameters on one element match.
        messagetext = "Number of devices in selection: " & ElementsToModifyList.Count & vbNewLine
        messagetext = messagetext & "Number of matching parameters: " & ParamCount & vbNewLine
        messagetext = messagetext & "Sum of all found parameter values: " & paramvaluetotal & vbNewLine & vbNewLine

        messagetext = messagetext & "Average of all found parameter values: " & paramvalueavg & vbNewLine
        messagetext = messagetext & "Average of (" & nonzeros & ") non-zero parameter values: " & paramvalueavgnonzero & vbNewLine
        messagetext = messagetext & "High of all found parameter values: " & highstart & vbNewLine
        messagetext = messagetext & "Low of all found parameter values: " & lowstart


        Dim uidatastr As String
        ' Looks up the display label of the built-in parameter with this id, in Revit's current
        ' language, so the comparison below follows the user's interface language.
        uidatastr = LabelUtils.GetLabelFor(CType(-1002053, DB.BuiltInParameter))
        ' When the typed name equals that label, ignoring case, the project's user worksets are
        ' listed after the statistics as id and name.
        If textbox_byname.Text.ToLower = uidatastr.ToLower Then
            messagetext = messagetext & vbNewLine
            messagetext = messagetext & vbNewLine
            messagetext = messagetext & "Project Worksets (IDs: Names)"

            Dim worksetcollector = New FilteredWorksetCollector(MyDoc)
            ' OfKind limits the collector to user worksets. The Kind test inside the loop repeats
            ' that condition per workset.
            worksetcollector.OfKind(WorksetKind.UserWorkset)
            For Each currentWorkset As Workset In worksetcollector
                If currentWorkset.Kind = WorksetKind.UserWorkset Then
                    messagetext = messagetext & vbNewLine & "    " & currentWorkset.Id.ToString & ": " & currentWorkset.Name
                End If
            Next
        ElseIf textbox_byname.Text.ToLower = "level" Then
            ' When the name typed is "level" in any case, the statistics are followed by every
            ' level's id and name instead.
            messagetext = messagetext & vbNewLine
            messagetext = messagetext & vbNewLine
            messagetext = messagetext & "Project Levels (IDs: Names)"
            Dim LevelCollector = New FilteredElementCollector(MyDoc)
            ' The category filter can return elements that are not Level objects, so each result
            ' is type-checked before it is cast.
            Dim LevelFilter = New ElementCategoryFilter(BuiltInCategory.OST_Levels)
            Dim levelList = LevelCollector.WherePasses(LevelFilter).ToElements()

            For Each LevelElem As Element In levelList
                If TypeOf LevelElem Is Level Then

                    Dim currentLevel = TryCast(LevelElem, Level)
                    messagetext = messagetext & vbNewLine & "    " & currentLevel.Id.ToString & ": " & currentLevel.Name
                End If
            Next


        End If

        ' Style 0 shows the message with a single OK button.
        MsgBox(messagetext, 0, "Parameter Statistics")

    End Sub

    ''' <summary>
    ''' Shows the replace textbox and its label only while find/replace is on. It also forces the
    ''' value mode and clears copy-from-parameter, so those options are never active together with
    ''' find/replace.
    ''' </summary>
    Private Sub CheckBox_FindReplace_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_FindReplace.CheckedChanged
        TextBox_replace.Visible = CheckBox_FindReplace.Checked
        ContainsLabel.Visible = CheckBox_FindReplace.Checked

        RadioButton_value.Checked = True
        If CheckBoxCopyFromParameter.Checked = True Then
            CheckBoxCopyFromParameter.Checked = False
        End If
    End Sub


    ''' <summary>
    ''' Double-clicking appends every selected category that is not already in
    ''' CategoriesToUseListBox, then rebuilds the item list for the new category set.
    ''' </summary>
    Private Sub CategoryListBox_DoubleClick(sender As Object, e As EventArgs) Handles CategoryListBox.DoubleClick

        If Not CategoryListBox.SelectedItem Is Nothing Then

            ' Handles multi-selection. Iteration runs over SelectedItems, not only SelectedItem.
            For Each itm As String In CategoryListBox.SelectedItems
                If CategoriesToUseListBox.Items.Contains(itm) Then Continue For ' don't add again
                CategoriesToUseListBox.Items.Add(itm)
            Next

            RefreshItemList()

        End If

    End Sub

    Private Sub CategoryListBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CategoryListBox.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Moves currentElement by the vector from myPoint1 to myPoint2 inside targetDoc. Revit only
    ''' accepts model changes inside an open transaction, so callers must have one started.
    ''' </summary>
    Function MoveAtoB(targetDoc As Document,
                      currentElement As Element,
                      myPoint1 As XYZ, myPoint2 As XYZ) As Boolean

        ' Equal points, within Revit's tolerance, mean no move is done.
        If myPoint1.IsAlmostEqualTo(myPoint2) Then

        Else

            Dim dispVector As XYZ

            Dim currentTag = TryCast(currentElement, DB.IndependentTag)
            Dim currentwire = TryCast(currentElement, DB.Electrical.Wire)
            Dim currentConduit = TryCast(currentElement, DB.Electrical.Conduit)

            ' Tags and conduits are left where they are. Only other elements get a displacement.
            If currentTag Is Nothing And currentConduit Is Nothing Then
                ' Example: from (1, 2, 0) to (4, 6, 0) the displacement is (3, 4, 0).
                dispVector = New XYZ(myPoint2.X - myPoint1.X, myPoint2.Y - myPoint1.Y, myPoint2.Z - myPoint1.Z)
                If currentwire Is Nothing Then
                    ' Pinned elements are skipped on this path. Wires take the branch below, which
                    ' has no pin check.
                    If Not currentElement.Pinned Then
                        ElementTransformUtils.MoveElement(targetDoc, currentElement.Id, dispVector)
                    End If
                Else
                    ' Wires are moved through their location curve rather than
                    ' ElementTransformUtils.
                    Dim CL = TryCast(currentElement.Location, LocationCurve)
                    CL.Move(dispVector)
                End If

            Else
                ' moving a tag does not work!
            End If

        End If

    End Function


    ''' <summary>
    ''' Every keystroke in the filter box rebuilds the category list from scratch.
    ''' </summary>
    Private Sub TextBoxCategoryFilter_TextChanged(sender As Object, e As EventArgs) Handles TextBoxCategoryFilter.TextChanged

        RefreshCategoryList()

    End Sub

    ''' <summary>
    ''' Fills CategoryListBox with all categories and subcategories, or only those whose text
    ''' contains the filter text, ignoring case.
    ''' </summary>
    Private Sub RefreshCategoryList()

        Dim myCatList As New List(Of String)

        ' The list comes fresh from GetListofCategoriesAndSubcategories on each call, so the
        ' filter always works on the full set.
        myCatList = GetListofCategoriesAndSubcategories()

        Dim completelist As List(Of String) = myCatList

        ' With an empty filter the full list is shown and nothing is preselected.
        If TextBoxCategoryFilter.Text = "" Then
            CategoryListBox.Items.Clear()
            CategoryListBox.Items.AddRange(completelist.ToArray)

        Else
            CategoryListBox.Items.Clear()
            Dim filteredlist() As String
            Dim i As Integer = 0
            ' Example: filter "elec" keeps "Electrical Fixtures" and "Electrical Equipment" but
            ' drops "Walls".
            For Each item In completelist
                If item.ToLower.Contains(TextBoxCategoryFilter.Text.ToLower) Then
                    ' The array grows by one slot per match, so it holds exactly the matches.
                    ReDim Preserve filteredlist(i)
                    filteredlist(i) = item
                    i = i + 1
                End If
            Next
            ' With no matches the array is never created and stays Nothing, so the listbox is left
            ' empty.
            If Not filteredlist Is Nothing Then CategoryListBox.Items.AddRange(filteredlist)

            ' Preselects the first filtered entry so a match is ready for the double-click add.
            If CategoryListBox.Items.Count > 0 Then
                CategoryListBox.SetSelected(0, True)
            End If

        End If

    End Sub

    Private Sub DisciplineComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DisciplineComboBox.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Toggling itemization of types only needs the item list rebuilt. The category list is left as
    ''' it is.
    ''' </summary>
    Private Sub ItemizeTypesCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles ItemizeTypesCheckBox.CheckedChanged

        RefreshItemList()
    End Sub




    ''' <summary>
    ''' Returns the type of an element by trying, in order, family instance, floor, group and wall.
    ''' Any other element gives Nothing, so callers must check for Nothing before using the result.
    ''' </summary>
    Function GetSymbolRef(elem As Element) As ElementType

        Dim symbExam As FamilyInstance = TryCast(elem, FamilyInstance)
        If Not symbExam Is Nothing Then
            Return (symbExam.Symbol)
        Else

            Dim floorExam As Floor = TryCast(elem, Floor)
            If Not floorExam Is Nothing Then
                Return floorExam.FloorType
            Else

                Dim groupExam As Group = TryCast(elem, Group)
                If Not groupExam Is Nothing Then
                    Return groupExam.GroupType
                Else

                    Dim wallExam As Wall = TryCast(elem, Wall)
                    If Not wallExam Is Nothing Then
                        Return wallExam.WallType
                    Else
                        Return Nothing

                    End If
                End If
            End If
        End If

    End Function


End Class
