' Builds the category, family and type labels that identify Revit elements in this form, and runs
' the parameter change over the elements in ElementsToModifyList. Each label function falls back
' through casts, the element's type element, its .NET class name and its own name, so for most
' elements it returns a string instead of throwing. The run handler checks its inputs and opens
' one transaction. For each element it names the element with GetFamilyStringFromElement and
' GetTypeStringFromElement, computes a new value and passes it to WriteElementParameters for the
' type, the instance or both. Failures and reported values are collected into one array and shown
' in an ErrorViewer after the transaction has ended.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.DB.Mechanical
Imports System.Collections.Generic
Imports System.Linq
Imports _2024FormGraph
Imports System.Management


Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Used as the For Each variable of the run handler, so after a run it still holds the last
    ''' element the loop reached.
    ''' </summary>
    Dim currentElement As Element

    ''' <summary>
    ''' MyApp and MyDoc are reassigned from RevitData at the start of each run;
    ''' GetDocumentFromDocumentName returns MyDoc when it finds no match.
    ''' </summary>
    Dim MyApp As UIApplication
    Dim MyDoc As Document
    ''' <summary>
    ''' Refilled at the start of every run with the non-type elements of the Sheets category in
    ''' MyDoc.
    ''' </summary>
    Dim GlobalSheetElementResult As ICollection(Of Element)
    Dim selected As DataGridViewSelectedCellCollection

    ''' <summary>
    ''' Walks every descendant of CurrentParent depth first, but not CurrentParent itself. It
    ''' appends each node's ImageIndex to its text and checks the node.
    ''' </summary>
    Private Sub SetAllNodeQuantities(ByVal CurrentParent As TreeNode)
        For Each tn As TreeNode In CurrentParent.Nodes
            ' The suffix is appended, not replaced, so a second call on the same tree gives text
            ' such as "Doors (3) (3)".
            tn.Text = tn.Text & " (" & tn.ImageIndex.ToString & ")"
            tn.Checked = True
            If tn.Nodes.Count > 0 Then SetAllNodeQuantities(tn)
        Next
    End Sub

    ''' <summary>
    ''' Finds an open document whose central name matches DocName. A Nothing name and a name with no
    ''' match both return MyDoc.
    ''' </summary>
    Private Function GetDocumentFromDocumentName(ByVal DocName As String) As Document
        'Returns the document containing the list of revit elements
        'probably needs to be modified to work with worksharing environments
        If DocName Is Nothing Then Return MyDoc
        Dim docs As DocumentSet

        docs = MyApp.Application.Documents
        For Each doc2 As Document In docs
            Dim docname2 As String = GetDocCentralName(doc2)
            ' The comparison ignores case, so "C:\A.rvt" matches "c:\a.rvt".
            If docname2.ToLower = DocName.ToLower Then
                Return doc2
            End If
        Next
        Return MyDoc
    End Function

    ''' <summary>
    ''' Returns the type label for an element. A sheet gives "SheetNumber-Name", any other view
    ''' gives its own name, and other elements give the name of their type element. The second
    ''' parameter is never read.
    ''' </summary>
    Function GetTypeStringFromElement(ByVal ElementToProcess As Element, ByVal MyDocNOTUSED As Document) As String
        If ElementToProcess Is Nothing Then Return ""
        Dim result As String = ""

        Dim ViewSheetRef As ViewSheet = TryCast(ElementToProcess, ViewSheet)
        If ViewSheetRef IsNot Nothing Then
            Return ViewSheetRef.SheetNumber & "-" & ElementToProcess.Name
        End If

        Dim ViewRef As View = TryCast(ElementToProcess, View)
        If ViewRef IsNot Nothing Then
            Return ElementToProcess.Name
        End If


        'both Family and Type are determined by the element type property
        Try
            Dim ElementTypeId As ElementId = ElementToProcess.GetTypeId
            ' An IntegerValue of -1 means the element has no separate type element, so its own
            ' name is used instead.
            If ElementTypeId.IntegerValue = -1 Then
                result = ElementToProcess.Name
            Else
                result = ElementToProcess.Document.GetElement(ElementTypeId).Name
            End If

        Catch ex As Exception
            ' Any failure while looking up the type falls back to the element's own name, so the
            ' function does not throw past this point.
            result = ElementToProcess.Name
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Returns the family label for an element, chosen by category. With no category it uses the
    ''' .NET class name, with two specific category ids it uses the panel name, and for a family
    ''' instance it uses the family name. Otherwise it uses the type's FamilyName or the class name,
    ''' and then adjusts that name for certain classes and for views.
    ''' </summary>
    Function GetFamilyStringFromElement(ByVal ElementToProcess As Element, ByVal MyDocNOTUSED As Document) As String
        Dim result As String = ""
        If ElementToProcess Is Nothing Then Return ""
        Dim ElementCategory As Category = ElementToProcess.Category

        Try
            'check to see if we have a "system" type element
            If ElementCategory Is Nothing Then
                'System Family types
                '"CeilingType"
                '"CurtainCurveType"
                '"CurtainGridType"
                '"CurtainWallType"
                '"DuctCurvesType"
                '"DuctInsulationType"
                '"DuctLiningType"
                '"ElementType"
                '"FillPatternElement"
                '"FlowDirectionType"
                '"FlowMarkerType"
                '"FlowTextType"
                '"FlowTurnType"
                '"HostObjAttributes"
                '"LevelType"
                '"MassLevelText"
                '"MassLevelTextType"
                '"MassType"
                '"MaterialElement"
                '"MEPSpaceType"
                '"MultilayeredFamilyType"
                '"PanelScheduleTemplate"
                '"ParameterElement"
                '"PartType"
                '"PerformanceAdviserRuleSet"
                '"PipeInsulationType"
                '"Rebar"
                '"RevitLinkType"
                '"ScheduleDefinition"
                '"StairsType"
                '"SystemClassifications"
                '"SystemType"
                '"TableStyle"
                '"Text"
                '"TextNoteType"
                '"TrayType"
                '"View"
                '"ViewFamilyType"
                '"WallSweepType"
                Try
                    ' A category-less element is labelled by its .NET class name. It falls back to
                    ' Name only if reading the class name throws.
                    result = ElementToProcess.GetType.Name
                Catch ex As Exception
                    result = ElementToProcess.Name
                End Try
                Dim stemp As String = ""
                Try
                    Dim elt As ElementType = TryCast(ElementToProcess, ElementType)
                    If elt IsNot Nothing Then
                        Try
                            stemp = elt.FamilyName
                        Catch ex As Exception

                        End Try
                    End If

                Catch ex As Exception
                    stemp = ""
                End Try
                ' The type's FamilyName replaces only the generic class name "ElementType"; more
                ' specific class names are kept as they are.
                If stemp <> "" And result = "ElementType" Then result = stemp
            ElseIf ElementToProcess.Category.Id.IntegerValue = -2008037 Or ElementToProcess.Category.Id.IntegerValue = -2008152 Then
                Dim es As ElectricalSystem = TryCast(ElementToProcess, ElectricalSystem)
                If es IsNot Nothing Then
                    result = es.PanelName
                End If
            Else
                Dim FalookupFamilyInstance As FamilyInstance = TryCast(ElementToProcess, FamilyInstance)
                If FalookupFamilyInstance IsNot Nothing Then
                    result = FalookupFamilyInstance.Symbol.Family.Name
                Else
                    Try
                        ' Elements that are not family instances are labelled from their type
                        ' element. When the type element is missing or is not an ElementType, the
                        ' class name is used instead.
                        Dim et As ElementType = TryCast(ElementToProcess.Document.GetElement(ElementToProcess.GetTypeId), ElementType)

                        If et IsNot Nothing Then
                            result = et.FamilyName
                        Else
                            result = ElementToProcess.GetType.Name

                            If ElementToProcess.Category IsNot Nothing Then
                                ' For elements in this category that are CurveElements, the class
                                ' name is replaced by the name of the line style.
                                If ElementToProcess.Category.Id.IntegerValue = -2000051 Then
                                    Dim elem_line As CurveElement = TryCast(ElementToProcess, CurveElement)
                                    If elem_line IsNot Nothing Then
                                        Dim lineStyle As GraphicsStyle = TryCast(elem_line.LineStyle, GraphicsStyle)
                                        If lineStyle IsNot Nothing Then
                                            result = lineStyle.Name
                                        End If
                                    End If

                                ElseIf ElementToProcess.Category.Id.IntegerValue = -2000530 Then
                                    ' For this category, the result becomes the class name
                                    ' followed by ": " and the name of the element that the
                                    ' summary table style parameter points to.
                                    Dim tableStyleId As ElementId = ElementToProcess.Parameter(BuiltInParameter.SCHEDULES_SUMMARY_TABLE_STYLE).AsElementId
                                    If tableStyleId IsNot Nothing Then
                                        Dim tableStyleElem As Element = ElementToProcess.Document.GetElement(tableStyleId)
                                        If tableStyleElem IsNot Nothing Then result = result & ": " & tableStyleElem.Name
                                    End If

                                End If
                            End If
                        End If

                        ' These overrides are matched against the lowercased class name, so they
                        ' apply only when an earlier step left the class name in result.
                        If result.ToLower = "familysymbol" Then
                            Try
                                Dim fs As FamilySymbol = TryCast(ElementToProcess, FamilySymbol)
                                result = fs.Family.Name
                            Catch ex As Exception
                                Dim s As String = ex.Message
                            End Try
                        ElseIf result.ToLower = "independenttag" Then
                            ' An independent tag is labelled by the family of its type. A failed
                            ' cast here throws and is caught below, which gives the element's own
                            ' name.
                            Dim fs As FamilySymbol = TryCast(ElementToProcess.Document.GetElement(ElementToProcess.GetTypeId), FamilySymbol)
                            result = fs.Family.Name
                        ElseIf result.ToLower = "roomtagtype" Then

                            Try
                                Dim elem_line As RoomTagType = TryCast(ElementToProcess, RoomTagType)
                                If elem_line IsNot Nothing Then result = elem_line.FamilyName

                            Catch ex As Exception
                                Dim str As String = ""
                            End Try
                        ElseIf result.ToLower = "spacetagtype" Then
                            Try
                                Dim elem_line As SpaceTagType = TryCast(ElementToProcess, SpaceTagType)
                                If elem_line IsNot Nothing Then result = elem_line.FamilyName

                            Catch ex As Exception
                                Dim str As String = ""
                            End Try

                        ElseIf result.ToLower = "importinstance" Then
                            ' Import instances are labelled by their category name instead of the
                            ' class name.
                            result = ElementToProcess.Category.Name.ToString
                        End If

                        ' Any result containing "view" is checked for both a template and a
                        ' legend, so both adjustments can apply to the same element.
                        If result.ToLower.Contains("view") Then
                            Dim tmpView As View = TryCast(ElementToProcess, View)
                            If tmpView IsNot Nothing Then
                                Try
                                    If tmpView.IsTemplate Then
                                        result = result & "Template"
                                    End If
                                Catch ex As Exception
                                    Dim s As String = ex.Message
                                End Try
                                'else does not work.  two 'if' statements needed.  (because template should override legend)
                            End If

                            ' When a viewport shows a legend view, "Legend" is put in front, so a
                            ' result of "Viewport" becomes "LegendViewport".
                            Dim tmpViewPort As Viewport = TryCast(ElementToProcess, Viewport)
                            If tmpViewPort IsNot Nothing Then
                                Try
                                    Dim v2 As View = TryCast(ElementToProcess.Document.GetElement(tmpViewPort.ViewId), View)
                                    If v2.ViewType = ViewType.Legend Then
                                        result = "Legend" & result
                                    End If
                                Catch ex As Exception
                                    Dim s As String = ex.Message
                                End Try
                            End If
                        End If

                    Catch ex As Exception
                        result = ElementToProcess.Name
                    End Try
                End If
            End If
        Catch ex As Exception
            ' The last fallback tries the class name and then the element name, so any exception
            ' in the branches above still yields a label.
            Try
                result = ElementToProcess.GetType.Name
            Catch ex2 As Exception
                result = ElementToProcess.Name
            End Try

        End Try

        Return result
    End Function

    ''' <summary>
    ''' Joins category, family and optionally type into one label. For example, category "Doors",
    ''' family "Single" and type "36x84" with ItemizeTypesCheckBox checked give "[Doors]-&gt;Single:
    ''' 36x84".
    ''' </summary>
    Function GetFamilyNameAndTypeString(ByVal FamilyElementToProcess As Element, ByVal MyDoc As Document) As String
        If FamilyElementToProcess Is Nothing Then Return ""
        Dim ExtensibleString As String = GetFamilyStringFromElement(FamilyElementToProcess, MyDoc)
        Dim TempString As String = GetTypeStringFromElement(FamilyElementToProcess, MyDoc)
        Dim TempCompareString As String = ExtensibleString
        ExtensibleString = "[" & GetCategoryString(FamilyElementToProcess, MyDoc) & "]->" & ExtensibleString


        ' The type is appended only if it differs from the bare family string, which was saved
        ' before the category prefix was added, so a view whose family and type are both its name
        ' shows the name only once.
        If ItemizeTypesCheckBox.Checked And (TempCompareString <> TempString) Then ExtensibleString = ExtensibleString & ": " & TempString

        Return ExtensibleString
    End Function

    ''' <summary>
    ''' Returns the category label. Category-less elements and failures give "System". Otherwise it
    ''' is the category name, led by the parent category and followed by a view kind suffix.
    ''' </summary>
    Function GetCategoryString(ByVal FamilyElementToProcess As Element, ByVal MyDoc As Document) As String
        If FamilyElementToProcess Is Nothing Then Return ""
        Dim ElementTypeString As String = ""

        Try
            Dim CurrentView As View = TryCast(FamilyElementToProcess, View)
            If CurrentView IsNot Nothing Then
                ' The casts are tested from most specific to least specific, and only views that
                ' are not plan, 3D or section views are checked for being assembly views.
                Dim tempViewPlan As ViewPlan = TryCast(FamilyElementToProcess, ViewPlan)
                If tempViewPlan IsNot Nothing Then
                    ElementTypeString = "Plan"
                Else
                    Dim View3d As View3D = TryCast(FamilyElementToProcess, View3D)
                    If View3d IsNot Nothing Then
                        ElementTypeString = "3D"
                    Else
                        Dim ViewSection As ViewSection = TryCast(FamilyElementToProcess, ViewSection)
                        If ViewSection IsNot Nothing Then
                            ElementTypeString = "Section"
                        Else
                            If CurrentView.IsAssemblyView Then ElementTypeString = "Assembly"
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ElementTypeString = ""
        End Try

        'typename = element.name except with pipe segments, which is the material name or family symbols, which is the family name
        'samples
        'Ducts, Rectangular Duct
        'Generic Models, Speaker
        'RGroups (Instances)
        'RGroups, Baths

        Dim TempString As String
        Try
            If FamilyElementToProcess.Category Is Nothing Then
                TempString = "System"
            Else

                Dim s As String = Nothing
                s = FamilyElementToProcess.Category.Name.ToString

                ' Categories whose name contains ".dwg" are renamed by whether the import instance
                ' is linked. This groups CAD files under two labels instead of one label per file.
                If s.ToLower.Contains(".dwg") Then
                    Dim i As ImportInstance = TryCast(FamilyElementToProcess, ImportInstance)
                    If i IsNot Nothing Then
                        If i.IsLinked Then
                            s = "CAD Links"
                        Else
                            s = "CAD Imports"
                        End If
                    End If
                    If s Is Nothing Then s = "CAD Links"
                End If

                ' Subcategories are shown as "Parent: Child".
                If FamilyElementToProcess.Category.Parent IsNot Nothing Then
                    s = FamilyElementToProcess.Category.Parent.Name.ToString & ": " & s
                End If

                ' The view suffix is added with no separator, so a plan view in a category named
                ' "Views" gives "ViewsPlan".
                TempString = s & ElementTypeString
            End If

        Catch ex As Exception
            TempString = "System"
        End Try

        Return TempString

    End Function

    ''' <summary>
    ''' Applies the chosen value or numbering to the chosen parameter of every element in
    ''' ElementsToModifyList, inside one transaction. It then lists the failures or values that were
    ''' collected.
    ''' </summary>
    Private Sub button_runvaluechanger_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles button_runvaluechanger.Click
        Dim docname As String
        ' docname identifies the document whose elements are kept when IncludeLinkedFilesCheckBox
        ' is checked. It uses the central model path if the document is workshared, and the local
        ' path otherwise.
        If MyDoc.IsWorkshared Then 'used for checking linked files
            If MyDoc.GetWorksharingCentralModelPath() IsNot Nothing Then docname = ModelPathUtils.ConvertModelPathToUserVisiblePath(MyDoc.GetWorksharingCentralModelPath())
        End If
        If docname = Nothing Then docname = MyDoc.PathName

        ' ElementClassFilter with True inverts the class test, so the collector keeps
        ' sheet-category elements that are not ElementTypes, and the types of that category are
        ' left out.
        Dim IFilter = New FilteredElementCollector(MyDoc)
        Dim CategoryFilter As ElementCategoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_Sheets)
        Dim typeFilter As ElementClassFilter = New ElementClassFilter(GetType(ElementType), True)
        Dim compoundFilter As LogicalAndFilter = New LogicalAndFilter(CategoryFilter, typeFilter)
        GlobalSheetElementResult = IFilter.WherePasses(compoundFilter).ToElements

        ' Both checks end the handler before the transaction is created, so nothing is started or
        ' changed on bad input.
        If textbox_byname.Text = "" Then MsgBox("Please specify a parameter to modify.", MsgBoxStyle.OkOnly, "Specify Parameter") : Exit Sub
        If ElementsToModifyList.Count = 0 Then MsgBox("No elements selected for modifying." & vbCrLf & vbCrLf & _
                                                      "Select elements in Revit or use the 'Filter' tab to create a selection set.", _
                                                      MsgBoxStyle.OkOnly, "Select Elements for Modify") : Exit Sub

        MyApp = Me.RevitData.Application
        MyDoc = MyApp.ActiveUIDocument.Document
        ' All writes share one transaction, so they are committed together, or rolled back
        ' together if the loop throws.
        Dim t1 As New Transaction(MyDoc, "Parameter Transformer")
        t1.Start()
        Dim instance_number As Integer
        Dim TypesQuantity As Integer = 0
        ' Holds failure messages and reported values. It has fixed slots 0 to 10000 and is never
        ' resized.
        Dim OriginalElementValues(10000) As String
        Dim ValuesQuantity As Integer = 0
        Dim NewNum As Integer
        ' A flat list of pairs: even slots hold "Family,Type" keys and the next odd slot holds the
        ' number given to that type.
        Dim OriginalElementValuesReference() As String
        Try
        ' In a single-line If the Else branch covers every statement after Else, so NewNum is set
        ' only when a start value is given. For example, a start of 5 makes both counters 4, so
        ' the first instance and the first new type both get 5. An empty box leaves both at 0.
        If textbox_startat.Text = "" Then instance_number = 0 Else instance_number = CInt(textbox_startat.Text) - 1 : NewNum = instance_number
        ' Creates slots 0 and 1 so the first duplicate scan has something to read while
        ' TypesQuantity is still 0.
        ReDim Preserve OriginalElementValuesReference(1)
        For Each currentElement In ElementsToModifyList
            ' When the box is checked, elements whose document path differs from docname are
            ' skipped.
            If IncludeLinkedFilesCheckBox.Checked Then
                Dim docname2 As String = Nothing
                If currentElement.Document.IsWorkshared Then 'used for checking linked files
                    If currentElement.Document.GetWorksharingCentralModelPath() IsNot Nothing Then docname2 = ModelPathUtils.ConvertModelPathToUserVisiblePath(currentElement.Document.GetWorksharingCentralModelPath())
                End If

                Dim docname3 As String = currentElement.Document.PathName
                Dim docname4 As String
                If docname2 <> Nothing Then docname4 = docname2 Else docname4 = docname3

                ' This comparison is an exact string match that is case sensitive, unlike the one
                ' in GetDocumentFromDocumentName.
                If docname4 <> docname Then Continue For
            End If


            Dim FirstValue As String = ""
            Dim SecondValue As String = ""
            ' The names are computed once per element and serve both as the duplicate key for
            ' types and in failure messages.
            FamilyName = GetFamilyStringFromElement(currentElement, MyDoc)
            TypeName = GetTypeStringFromElement(currentElement, MyDoc)

            'Modify Types
            If RadioButton_TypeOnly.Checked Or RadioButton_TypeOrInstance.Checked Then
                Dim TypeNumber As Integer
                Dim NewTypeValue As String
                Dim check_duplicate As Integer
                ' Scans every slot for this element's "Family,Type" key. On a match the stored
                ' number is reused and the whole type write is skipped, so each distinct type is
                ' written only once per run.
                For check_duplicate = 0 To TypesQuantity
                    If OriginalElementValuesReference(check_duplicate) = FamilyName & "," & TypeName Then
                        TypeNumber = Val(OriginalElementValuesReference(check_duplicate + 1))
                        GoTo skip_type
                    End If
                Next

                ' Grows the array by one pair. The first new type makes slots 0 to 3, stores its
                ' key at 0 and its number at 1, and moves TypesQuantity to 2.
                ReDim Preserve OriginalElementValuesReference(TypesQuantity + 3)
                OriginalElementValuesReference(TypesQuantity) = FamilyName & "," & TypeName

                NewNum = NewNum + 1
                TypeNumber = NewNum

                OriginalElementValuesReference(TypesQuantity + 1) = TypeNumber

                TypesQuantity = TypesQuantity + 2


                If RadioButton_value.Checked Then
                    If CheckBoxCopyFromParameter.Checked Then

                        'attempt to set build in looking parameter as string according to value of another parameter
                        NewTypeValue = GetParameterOrPropertyValue(currentElement, ComboBox_CopyFromParameter.Text, MyDoc, "Either", False) 'searches for either an instance or a type property
                    Else
                        NewTypeValue = textbox_value.Text
                    End If
                Else
                    ' In numbering mode the type gets the next NewNum. This counter is separate
                    ' from instance_number, so types and instances count independently.
                    NewTypeValue = TypeNumber

                    ' Pads with leading zeros up to the digit count. For 3 digits, 7 becomes "007"
                    ' and 42 becomes "042"; numbers that already have enough digits are left
                    ' unchanged.
                    If CheckBox_ForceZeros.Checked Then
                        If Val(TextBox_digits.Text) > 0 Then
                            Dim i As Integer
                            For i = 2 To CInt(TextBox_digits.Text)
                                If TypeNumber < (10 ^ (i - 1)) Then NewTypeValue = "0" & NewTypeValue
                            Next
                        End If
                    End If
                    If CheckBox_Prefix.Checked Then NewTypeValue = textbox_prefix.Text & NewTypeValue
                    ' The parameter value is put in front after the text prefix, so it ends up
                    ' outermost. For example, "L1" with prefix "A-" and number "007" gives
                    ' "L1A-007".
                    If CheckBox_useparamasprefix.Checked Then
                        Dim newprefixstring As String = ""
                        newprefixstring = GetParameterOrPropertyValue(currentElement, textbox_useparamasprefix.Text, MyDoc, "Either", False)
                        NewTypeValue = newprefixstring & NewTypeValue
                    End If

                End If
                Dim byname As Boolean = RadioButton_byname.Checked
                'Process types here
                Try
                    ' A throw here does not stop the loop; the element is recorded below and
                    ' processing moves on.
                    FirstValue = WriteElementParameters(currentElement, "Type", byname, textbox_byname.Text, NewTypeValue, t1, MyDoc, -1)
                Catch ex2 As Exception
                    Try
                        CheckString = "ElementID: " & currentElement.Id.IntegerValue.ToString & " Family: " & FamilyName & " Type: " & TypeName

                        OriginalElementValues(ValuesQuantity) = CheckString
                        ValuesQuantity = ValuesQuantity + 1
                    Catch ex As Exception

                    End Try
                End Try
' Repeated types jump here. When both modes are selected, the instance section below still runs
' for them.
skip_type:
            End If

            'Modify Instances
            If RadioButton_InstanceOnly.Checked Or RadioButton_TypeOrInstance.Checked Then
                Dim NewInstanceValue As String
                If RadioButton_value.Checked Then
                    If CheckBoxCopyFromParameter.Checked Then
                        'attempt to set build in looking parameter as string according to value of another parameter
                        NewInstanceValue = GetParameterOrPropertyValue(currentElement, ComboBox_CopyFromParameter.Text, MyDoc, "Either", False) 'searches for either an instance or a type property
                    Else
                        NewInstanceValue = textbox_value.Text
                    End If
                Else
                    ' instance_number rises by one for each element that reaches this point, so
                    ' instances are numbered one after another in list order.
                    instance_number = instance_number + 1
                    NewInstanceValue = instance_number
                    If CheckBox_ForceZeros.Checked Then
                        If Val(TextBox_digits.Text) > 0 Then
                            Dim i As Integer
                            For i = 2 To CInt(TextBox_digits.Text)
                                If instance_number < (10 ^ (i - 1)) Then NewInstanceValue = "0" & NewInstanceValue
                            Next
                        End If

                    End If
                    If CheckBox_Prefix.Checked Then NewInstanceValue = textbox_prefix.Text & NewInstanceValue
                    If CheckBox_useparamasprefix.Checked Then
                        Dim newsuffixstring As String = ""
                        newsuffixstring = GetParameterOrPropertyValue(currentElement, textbox_useparamasprefix.Text, MyDoc, "Either", False)
                        NewInstanceValue = newsuffixstring & NewInstanceValue
                    End If

                End If
                Dim byname As Boolean = RadioButton_byname.Checked
                'Process instances here
                Try
                    ' The instance write uses the same builder steps as the type write, but with
                    ' its own counter.
                    SecondValue = WriteElementParameters(currentElement, "Instance", byname, textbox_byname.Text, NewInstanceValue, t1, MyDoc, -1)
                Catch ex2 As Exception
                    Try
                        CheckString = "ElementID: " & currentElement.Id.IntegerValue.ToString & " Family: " & FamilyName & " Type: " & TypeName
                        OriginalElementValues(ValuesQuantity) = CheckString
                        ValuesQuantity = ValuesQuantity + 1
                    Catch ex As Exception

                    End Try
                End Try
            End If
            ' Chooses which returned value to report. In the mode that writes both, a value is
            ' reported only if both writes returned something, and the instance result is the one
            ' used.
            Try
                CheckString = ""
                If RadioButton_TypeOrInstance.Checked And (SecondValue <> "" And FirstValue <> "") Then
                    CheckString = SecondValue
                ElseIf RadioButton_InstanceOnly.Checked And SecondValue <> "" Then
                    CheckString = SecondValue
                ElseIf RadioButton_TypeOnly.Checked And FirstValue <> "" Then
                    CheckString = FirstValue
                End If

                ' A returned value is added only if it is not already in the list, so each
                ' distinct value appears once however many elements produced it.
                If CheckString <> "" Then
                    Dim duplicateString As Boolean = False
                    If ValuesQuantity > 0 Then
                        Dim i As Integer
                        For i = 0 To ValuesQuantity - 1
                            If OriginalElementValues(i) = CheckString Then
                                duplicateString = True
                            End If
                        Next
                    End If

                    If duplicateString = False Then
                        OriginalElementValues(ValuesQuantity) = CheckString
                        ValuesQuantity = ValuesQuantity + 1
                    End If
                End If
            Catch ex As Exception
                ' If the reporting step throws, the element is recorded by id, family and type
                ' instead.
                Try
                    CheckString = "ElementID: " & currentElement.Id.IntegerValue.ToString & " Family: " & FamilyName & " Type: " & TypeName
                    OriginalElementValues(ValuesQuantity) = CheckString
                    ValuesQuantity = ValuesQuantity + 1

                Catch ex2 As Exception

                End Try
            End Try
        Next
        ' Commit is reached only if the loop finishes; any exception skips straight to Finally.
        t1.Commit()
        Finally
            ' If the transaction is still started, Commit was never reached, so the edits are
            ' rolled back before Dispose. The exception still propagates, since there is no Catch.
            If t1.GetStatus() = TransactionStatus.Started Then t1.RollBack()
            t1.Dispose()
        End Try

        ' The item list is refreshed only when the edited parameter's name contains "name" in any
        ' case, since the labels shown may come from element or type names.
        If textbox_byname.Text.ToLower.Contains("name") Then
            RefreshItemList()
        End If

        Try
            ' Every collected message and value is shown in a single modal list after the
            ' transaction has already ended.
            If ValuesQuantity > 0 Then
                Dim MyErrorViewer As New ErrorViewer
                Dim i2 As Integer
                For i2 = 0 To ValuesQuantity - 1
                    MyErrorViewer.CircuitsListBox.Items.Add(OriginalElementValues(i2))
                Next
                MyErrorViewer.ShowDialog()
            End If
        Catch ex As Exception
            MsgBox("Unable to display list of errors.")
        End Try

        ' This message appears even when the error list was shown or some writes failed.
        MsgBox("Done modifying parameters." & vbCrLf & vbCrLf & _
               "Note: If you received a worksharing error from Revit, Revit will have cancelled all edits due to selected elements being owned by other users.", MsgBoxStyle.OkOnly, "Parameter Modify")
    End Sub

End Class
