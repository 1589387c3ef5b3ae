' Builds the list of property and parameter names that the form offers for the elements in
' ElementsToModifyList, drawn from MyDoc and, for rooms and spaces, from the documents in
' ListOfLinkedDocs. GetListOfPropertiesAndParametersFromSet first lays down fixed names that are
' not read from any parameter set. It then adds room and space parameter names taken from one
' sample element each. Next it walks the elements once, adding names tied to particular element
' types plus the instance and type parameter names of the first element seen for each family key.
' GetTypeParameterSetIterator supplies the type-level parameters for that walk. Most names are
' checked against the list before being appended, and ProgressBar1 and FinishedLabel report
' progress during the walk.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.ApplicationServices
Imports Application = Autodesk.Revit.ApplicationServices.Application
Imports System.Collections
Imports System.Windows.Forms

Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

#Region "Variables"

#End Region


#Region "Get List of Props and Params for Base Schedule on Open"

    ''' <summary>
    ''' Returns the names in the order they were appended. The array grows one slot at a time with
    ''' ReDim Preserve, which copies it into a new array one element longer, and ArrayIterator
    ''' always holds the next free index. Every append therefore has to keep the ReDim, assign,
    ''' increment sequence, or entries get overwritten or left empty.
    ''' </summary>
    Public Function GetListOfPropertiesAndParametersFromSet() As String()

        ' Called before anything else, ahead of the room and space lookups that iterate
        ' ListOfLinkedDocs.
        FillListOfDocumentsWithRooomSpaceLists()

        ' Holds the family keys already processed in the main loop. It starts as Nothing, which is
        ' why the lookup that reads it is guarded with IsNot Nothing.
        Dim ListOfAllFamiliesString() As String
        Dim FamilyArrayIterator As Integer = 0
        Dim ArrayIterator As Integer = 0
        Dim ListOfParameters() As String
        ' These flags are locals that start False, so the room and space blocks run on every call.
        Dim FilledRoomList As Boolean = False
        Dim FilledSpaceList As Boolean = False
        Dim CheckedForView As Boolean = False
        Dim CheckedForViewRef As Boolean = False

        ' Each Checked flag lets its type-specific block add its names at most once per call, on
        ' the first element that matches.
        Dim CheckedForElectricalConnectors As Boolean = False
        Dim CheckedForDuct As Boolean = False
        Dim CheckedForWall As Boolean = False
        Dim CheckedForTextNote As Boolean = False
        Dim CheckedForTag As Boolean = False
        Dim CheckedForClouds As Boolean = False
        Dim CheckedForSpaceType As Boolean = False

        Dim CurrentText As String
        Dim ThisTagText As String
        Dim CreationTimeString As String

        ' On an empty set, ReDim Preserve with index 0 creates a one-slot array, so the caller
        ' gets a single empty string rather than an empty array.
        If (ElementsToModifyList.Count = 0) = True Then

            ReDim Preserve ListOfParameters(ArrayIterator)

            ListOfParameters(ArrayIterator) = ""
            Return ListOfParameters

        End If

        ' Thirty-two fixed names go in here at indices 0 to 31, leaving ArrayIterator at 32 after
        ' the last one. They are added for every non-empty set, whatever the elements are.
        ReDim Preserve ListOfParameters(ArrayIterator)
        ListOfParameters(ArrayIterator) = "Type"
        ArrayIterator = ArrayIterator + 1
        ReDim Preserve ListOfParameters(ArrayIterator)
        ListOfParameters(ArrayIterator) = "Family"
        ArrayIterator = ArrayIterator + 1
        ReDim Preserve ListOfParameters(ArrayIterator)
        ListOfParameters(ArrayIterator) = "Family and Type"
        ArrayIterator = ArrayIterator + 1

        ReDim Preserve ListOfParameters(ArrayIterator)
        ListOfParameters(ArrayIterator) = "Space.Boundary"
        ArrayIterator = ArrayIterator + 1
        ReDim Preserve ListOfParameters(ArrayIterator)
        ListOfParameters(ArrayIterator) = "Property.Host"
        ArrayIterator = ArrayIterator + 1
        ReDim Preserve ListOfParameters(ArrayIterator)
        ListOfParameters(ArrayIterator) = "Category"
        ArrayIterator = ArrayIterator + 1
        ReDim Preserve ListOfParameters(ArrayIterator)
        ListOfParameters(ArrayIterator) = "Property.IsWorkPlaneFlipped"
        ArrayIterator = ArrayIterator + 1
        ReDim Preserve ListOfParameters(ArrayIterator)
        ListOfParameters(ArrayIterator) = "Property.Mirrored"
        ArrayIterator = ArrayIterator + 1
        ReDim Preserve ListOfParameters(ArrayIterator)
        ListOfParameters(ArrayIterator) = "Rotation.Degrees"
        ArrayIterator = ArrayIterator + 1

        ReDim Preserve ListOfParameters(ArrayIterator)
        ListOfParameters(ArrayIterator) = "Location.X"
        ArrayIterator = ArrayIterator + 1
        ReDim Preserve ListOfParameters(ArrayIterator)
        ListOfParameters(ArrayIterator) = "SharedCoordinates.X"
        ArrayIterator = ArrayIterator + 1
        ReDim Preserve ListOfParameters(ArrayIterator)
        ListOfParameters(ArrayIterator) = "Location.Y"
        ArrayIterator = ArrayIterator + 1
        ReDim Preserve ListOfParameters(ArrayIterator)
        ListOfParameters(ArrayIterator) = "SharedCoordinates.Y"
        ArrayIterator = ArrayIterator + 1
        ReDim Preserve ListOfParameters(ArrayIterator)
        ListOfParameters(ArrayIterator) = "Location.Z"
        ArrayIterator = ArrayIterator + 1
        ReDim Preserve ListOfParameters(ArrayIterator)
        ListOfParameters(ArrayIterator) = "SharedCoordinates.Z"
        ArrayIterator = ArrayIterator + 1
        ReDim Preserve ListOfParameters(ArrayIterator)
        ListOfParameters(ArrayIterator) = "Geometry.Edges"
        ArrayIterator = ArrayIterator + 1
        ReDim Preserve ListOfParameters(ArrayIterator)
        ListOfParameters(ArrayIterator) = "Geometry.Center.X"
        ArrayIterator = ArrayIterator + 1
        ReDim Preserve ListOfParameters(ArrayIterator)
        ListOfParameters(ArrayIterator) = "Geometry.Center.Y"
        ArrayIterator = ArrayIterator + 1
        ReDim Preserve ListOfParameters(ArrayIterator)
        ListOfParameters(ArrayIterator) = "Geometry.Center.Z"
        ArrayIterator = ArrayIterator + 1
        ReDim Preserve ListOfParameters(ArrayIterator)
        ListOfParameters(ArrayIterator) = "Element.Pinned"
        ArrayIterator = ArrayIterator + 1

        ReDim Preserve ListOfParameters(ArrayIterator)
        ListOfParameters(ArrayIterator) = "Location.EndPointX"
        ArrayIterator = ArrayIterator + 1
        ReDim Preserve ListOfParameters(ArrayIterator)
        ListOfParameters(ArrayIterator) = "Location.EndPointY"
        ArrayIterator = ArrayIterator + 1
        ReDim Preserve ListOfParameters(ArrayIterator)
        ListOfParameters(ArrayIterator) = "Location.EndPointZ"
        ArrayIterator = ArrayIterator + 1
        ReDim Preserve ListOfParameters(ArrayIterator)
        ListOfParameters(ArrayIterator) = "View.VisualStyle"
        ArrayIterator = ArrayIterator + 1
        ReDim Preserve ListOfParameters(ArrayIterator)
        ListOfParameters(ArrayIterator) = "Project.FilePath"
        ArrayIterator = ArrayIterator + 1

        ReDim Preserve ListOfParameters(ArrayIterator)
        ListOfParameters(ArrayIterator) = "Worksharing.CreatedBy"
        ArrayIterator = ArrayIterator + 1
        ReDim Preserve ListOfParameters(ArrayIterator)
        ListOfParameters(ArrayIterator) = "Worksharing.CurrentOwner"
        ArrayIterator = ArrayIterator + 1
        ReDim Preserve ListOfParameters(ArrayIterator)
        ListOfParameters(ArrayIterator) = "Worksharing.LastUpdateInCentralBy"
        ArrayIterator = ArrayIterator + 1

        ReDim Preserve ListOfParameters(ArrayIterator)
        ListOfParameters(ArrayIterator) = "GUID"
        ArrayIterator = ArrayIterator + 1
        ReDim Preserve ListOfParameters(ArrayIterator)
        ListOfParameters(ArrayIterator) = "ElementID"
        ArrayIterator = ArrayIterator + 1
        ReDim Preserve ListOfParameters(ArrayIterator)
        ListOfParameters(ArrayIterator) = "Electrical Connector Circuits"
        ArrayIterator = ArrayIterator + 1
        ReDim Preserve ListOfParameters(ArrayIterator)
        ListOfParameters(ArrayIterator) = "Family.IsInPlace"
        ArrayIterator = ArrayIterator + 1

        ' This label is looked up once because two places use it: revision clouds get it with a
        ' "Revision." prefix, and views get it bare after the loop.
        Dim DocInPlaceInst As String = LabelUtils.GetLabelFor(CType(-1005206, BuiltInParameter))


        ' Maximum equals the element count, and the value rises once per element before any skip,
        ' so it reaches Maximum exactly when the loop ends.
        ProgressBar1.Maximum = ElementsToModifyList.Count
        ProgressBar1.Value = 0
        ProgressBar1.Visible = True
        ProgressBar1.Refresh()

        FinishedLabel.Text = "Retrieving all available parameters..."
        FinishedLabel.Visible = True
        FinishedLabel.Refresh()


        ' Room parameters come from a single sample room, not from the selected elements, so room
        ' names are offered even when no room is selected.
        If FilledRoomList = False Then

            Try
                Dim ListOfRoomsByCat As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_Rooms, MyDoc)

                Dim FoundRoomElem As DB.Architecture.Room

                ' Only the first element of the category is examined. If that element does not
                ' cast to Room, FoundRoomElem stays Nothing even when later elements are rooms.
                For Each elem As Element In ListOfRoomsByCat
                    FoundRoomElem = TryCast(elem, DB.Architecture.Room)
                    Exit For
                Next

                If FoundRoomElem Is Nothing Then

                    ' This fallback runs only when MyDoc yields no room, and it stops at the first
                    ' linked document whose first room element casts successfully.
                    For Each tempdoc As Document In ListOfLinkedDocs

                        ListOfRoomsByCat = ReturnElementCollectionFromCategory(BuiltInCategory.OST_Rooms, tempdoc)

                        For Each elem As Element In ListOfRoomsByCat
                            FoundRoomElem = TryCast(elem, DB.Architecture.Room)
                            Exit For
                        Next

                        If FoundRoomElem Is Nothing = False Then
                            Exit For
                        End If

                    Next

                End If


                If FoundRoomElem Is Nothing = False Then

                    ' Each name gets a "Room: " prefix, keeping it apart from the same name read
                    ' from an element. A room parameter named Name, for example, becomes "Room:
                    ' Name".
                    Dim RoomParamIterator As ParameterSetIterator = FoundRoomElem.Parameters.GetEnumerator

                    While RoomParamIterator.MoveNext()

                        Dim TempParam As Parameter = RoomParamIterator.Current

                        ' Parameters without a Definition have no name to list, so they are
                        ' skipped.
                        If Not TempParam.Definition Is Nothing Then

                            If Not ListOfParameters Is Nothing AndAlso Array.IndexOf(ListOfParameters, "Room: " & TempParam.Definition.Name) > -1 Then
                                Continue While
                            End If

                            ReDim Preserve ListOfParameters(ArrayIterator)
                            ListOfParameters(ArrayIterator) = "Room: " & TempParam.Definition.Name
                            ArrayIterator = ArrayIterator + 1
                        End If

                    End While

                    FilledRoomList = True

                End If

            Catch ex As Exception
                ' A failure anywhere in the room lookup is swallowed. Names appended before the
                ' failure stay in the list, and the method continues with spaces.
                CurrentText = ""
            End Try


        End If


        ' Mirrors the room block for MEP spaces: one sample space from MyDoc or else the first
        ' linked document that has one, with names prefixed "Space: ".
        If FilledSpaceList = False Then

            Try
                Dim ListOfSpacesByCat As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_MEPSpaces, MyDoc)

                Dim FoundSpaceElem As DB.Mechanical.Space

                For Each elem As Element In ListOfSpacesByCat
                    FoundSpaceElem = TryCast(elem, DB.Mechanical.Space)
                    Exit For
                Next

                If FoundSpaceElem Is Nothing Then

                    For Each tempdoc As Document In ListOfLinkedDocs

                        ListOfSpacesByCat = ReturnElementCollectionFromCategory(BuiltInCategory.OST_MEPSpaces, tempdoc)

                        For Each elem As Element In ListOfSpacesByCat
                            FoundSpaceElem = TryCast(elem, DB.Mechanical.Space)
                            Exit For
                        Next

                        If FoundSpaceElem Is Nothing = False Then
                            Exit For
                        End If

                    Next

                End If


                If FoundSpaceElem Is Nothing = False Then

                    Dim SpaceParamIterator As ParameterSetIterator = FoundSpaceElem.Parameters.GetEnumerator

                    While SpaceParamIterator.MoveNext()

                        Dim TempParam As Parameter = SpaceParamIterator.Current

                        If Not TempParam.Definition Is Nothing Then

                            If ListOfParameters IsNot Nothing AndAlso Array.IndexOf(ListOfParameters, "Space: " & TempParam.Definition.Name) > -1 Then
                                Continue While
                            End If

                            ReDim Preserve ListOfParameters(ArrayIterator)
                            ListOfParameters(ArrayIterator) = "Space: " & TempParam.Definition.Name
                            ArrayIterator = ArrayIterator + 1
                        End If

                    End While

                    FilledSpaceList = True

                End If

            Catch ex As Exception
                CurrentText = ""
            End Try

        End If

        ' The main walk over the selected elements. It adds type-specific names, then harvests
        ' parameters from the first element of each family key.
        For Each CurrentElem As DB.Element In ElementsToModifyList

            ProgressBar1.Value = ProgressBar1.Value + 1

            ' The bar repaints and the message queue is pumped only every 100 elements, so the
            ' form stays responsive without a repaint per element. With 250 elements this happens
            ' at 100 and 200.
            If ProgressBar1.Value Mod 100 = 0 Then
                ProgressBar1.Refresh()
                System.Windows.Forms.Application.DoEvents()
            End If

            ' FamilyName is not a local of this method, so its last value remains set on the form
            ' after the call returns.
            FamilyName = GetFamilyStringFromElement(CurrentElem, MyDoc)

            ' The two circuit labels are added only for the first ElectricalSystem found, and
            ' IndexOf guards against adding either one twice.
            If CheckedForElectricalConnectors = False Then

                Dim CurrentElemElectConn As DB.Electrical.ElectricalSystem = TryCast(CurrentElem, DB.Electrical.ElectricalSystem)

                If CurrentElemElectConn Is Nothing = False Then

                    CheckedForElectricalConnectors = True

                    If Array.IndexOf(ListOfParameters, "Circuit." & LabelUtils.GetLabelFor(CType(-1140174, BuiltInParameter))) > -1 Then
                    Else

                        ReDim Preserve ListOfParameters(ArrayIterator)
                        ListOfParameters(ArrayIterator) = "Circuit." & LabelUtils.GetLabelFor(CType(-1140174, BuiltInParameter))
                        ArrayIterator = ArrayIterator + 1

                    End If

                    If Array.IndexOf(ListOfParameters, "Circuit." & LabelUtils.GetLabelFor(CType(-1140175, BuiltInParameter))) > -1 Then
                    Else

                        ReDim Preserve ListOfParameters(ArrayIterator)
                        ListOfParameters(ArrayIterator) = "Circuit." & LabelUtils.GetLabelFor(CType(-1140175, BuiltInParameter))
                        ArrayIterator = ArrayIterator + 1

                    End If

                    ' For that first electrical system only, the key becomes GetCategoryString's
                    ' result rather than the family string, and that value is what gets recorded
                    ' in ListOfAllFamiliesString.
                    FamilyName = GetCategoryString(CurrentElem, CurrentElem.Document)

                    If CurrentElemElectConn.CircuitType = DB.Electrical.CircuitType.Circuit Then
                        CurrentText = ""
                    End If

                End If

            End If

            ' An element whose key has already been processed skips everything below, including
            ' parameter harvesting. Parameters are therefore read from only the first element per
            ' key. Two instances giving the same family string contribute once.
            If ListOfAllFamiliesString IsNot Nothing AndAlso Array.IndexOf(ListOfAllFamiliesString, FamilyName) > -1 Then
                Continue For
            End If

            ' For the first duct that reaches here, three built-in parameter labels are added
            ' bare, without a prefix, each one checked for duplicates.
            If CheckedForDuct = False Then

                Dim CurrentElemAsDuct As DB.Mechanical.Duct = TryCast(CurrentElem, DB.Mechanical.Duct)

                If CurrentElemAsDuct Is Nothing = False Then

                    If Array.IndexOf(ListOfParameters, LabelUtils.GetLabelFor(CType(-1114101, BuiltInParameter))) > -1 Then
                    Else

                        ReDim Preserve ListOfParameters(ArrayIterator)
                        ListOfParameters(ArrayIterator) = LabelUtils.GetLabelFor(CType(-1114101, BuiltInParameter))
                        ArrayIterator = ArrayIterator + 1

                    End If

                    If Array.IndexOf(ListOfParameters, LabelUtils.GetLabelFor(CType(-1114103, BuiltInParameter))) > -1 Then
                    Else

                        ReDim Preserve ListOfParameters(ArrayIterator)
                        ListOfParameters(ArrayIterator) = LabelUtils.GetLabelFor(CType(-1114103, BuiltInParameter))
                        ArrayIterator = ArrayIterator + 1

                    End If

                    If Array.IndexOf(ListOfParameters, LabelUtils.GetLabelFor(CType(-1114102, BuiltInParameter))) > -1 Then
                    Else

                        ReDim Preserve ListOfParameters(ArrayIterator)
                        ListOfParameters(ArrayIterator) = LabelUtils.GetLabelFor(CType(-1114102, BuiltInParameter))
                        ArrayIterator = ArrayIterator + 1

                    End If

                    CheckedForDuct = True

                End If

            End If


            ' Wall.Width is added once per call, when the first wall reaches this point.
            If CheckedForWall = False Then

                Dim CurrentElemAsWall As DB.Wall = TryCast(CurrentElem, DB.Wall)

                If CurrentElemAsWall Is Nothing = False Then

                    ReDim Preserve ListOfParameters(ArrayIterator)
                    ListOfParameters(ArrayIterator) = "Wall.Width"
                    ArrayIterator = ArrayIterator + 1

                    CheckedForWall = True

                End If

            End If


            ' Property.Text is added once per call, when the first TextNote reaches this point.
            If CheckedForTextNote = False Then

                Dim CurrentElemAsTextNote As DB.TextNote = TryCast(CurrentElem, DB.TextNote)

                If CurrentElemAsTextNote Is Nothing = False Then

                    ReDim Preserve ListOfParameters(ArrayIterator)
                    ListOfParameters(ArrayIterator) = "Property.Text"
                    ArrayIterator = ArrayIterator + 1

                    CheckedForTextNote = True

                End If

            End If

            ' Any of the four tag kinds sets the flag, so Property.TagText is added once no matter
            ' which kind appears first.
            If CheckedForTag = False Then

                Dim CurrentElemAsTag As DB.IndependentTag = TryCast(CurrentElem, DB.IndependentTag)
                Dim CurrentElemAsAreaTag As DB.AreaTag = TryCast(CurrentElem, DB.AreaTag)
                Dim CurrentElemAsSpaceTag As DB.SpatialElementTag = TryCast(CurrentElem, DB.SpatialElementTag)
                Dim CurrentElemAsRoomTag As DB.Architecture.RoomTag = TryCast(CurrentElem, DB.Architecture.RoomTag)

                If CurrentElemAsTag Is Nothing = False Or CurrentElemAsAreaTag Is Nothing = False Or CurrentElemAsSpaceTag Is Nothing = False Or CurrentElemAsRoomTag Is Nothing = False Then

                    ReDim Preserve ListOfParameters(ArrayIterator)
                    ListOfParameters(ArrayIterator) = "Property.TagText"
                    ArrayIterator = ArrayIterator + 1

                    CheckedForTag = True

                End If

            End If


            ' This block does not test the element's type. It runs on the first element that gets
            ' past the key check, so these six labels are added on any call with at least one such
            ' element.
            If CheckedForSpaceType = False Then

                Dim CircuitNumParam As String = LabelUtils.GetLabelFor(CType(-1140103, BuiltInParameter))
                Dim PanelNameParam As String = LabelUtils.GetLabelFor(CType(-1140104, BuiltInParameter))
                Dim CreationStampParam As String = LabelUtils.GetLabelFor(CType(-1140004, BuiltInParameter))
                Dim SpaceNameParam As String = LabelUtils.GetLabelFor(CType(-1140089, BuiltInParameter))
                Dim SpaceNumParam As String = LabelUtils.GetLabelFor(CType(-1140038, BuiltInParameter))
                Dim UnevenLoadParam As String = LabelUtils.GetLabelFor(CType(-1140154, BuiltInParameter))

                ' Three labels are stored with a "Circuit." prefix and the other three bare;
                ' IndexOf compares the exact stored text, so the prefix matters for the duplicate
                ' check.
                If Array.IndexOf(ListOfParameters, "Circuit." & SpaceNameParam) > -1 Then
                Else

                    ReDim Preserve ListOfParameters(ArrayIterator)
                    ListOfParameters(ArrayIterator) = "Circuit." & SpaceNameParam
                    ArrayIterator = ArrayIterator + 1

                End If

                If Array.IndexOf(ListOfParameters, "Circuit." & SpaceNumParam) > -1 Then
                Else

                    ReDim Preserve ListOfParameters(ArrayIterator)
                    ListOfParameters(ArrayIterator) = "Circuit." & SpaceNumParam
                    ArrayIterator = ArrayIterator + 1

                End If


                If Array.IndexOf(ListOfParameters, "Circuit." & UnevenLoadParam) > -1 Then
                Else

                    ReDim Preserve ListOfParameters(ArrayIterator)
                    ListOfParameters(ArrayIterator) = "Circuit." & UnevenLoadParam
                    ArrayIterator = ArrayIterator + 1

                End If


                If Array.IndexOf(ListOfParameters, CircuitNumParam) > -1 Then
                Else

                    ReDim Preserve ListOfParameters(ArrayIterator)
                    ListOfParameters(ArrayIterator) = CircuitNumParam
                    ArrayIterator = ArrayIterator + 1

                End If

                If Array.IndexOf(ListOfParameters, PanelNameParam) > -1 Then
                Else

                    ReDim Preserve ListOfParameters(ArrayIterator)
                    ListOfParameters(ArrayIterator) = PanelNameParam
                    ArrayIterator = ArrayIterator + 1

                End If


                If Array.IndexOf(ListOfParameters, CreationStampParam) > -1 Then
                Else

                    ReDim Preserve ListOfParameters(ArrayIterator)
                    ListOfParameters(ArrayIterator) = CreationStampParam
                    ArrayIterator = ArrayIterator + 1

                End If


                CheckedForSpaceType = True

            End If

            ' The first revision cloud adds three "Revision."-prefixed names, one of them reusing
            ' the label computed before the loop.
            If CheckedForClouds = False Then

                Dim CurrentElemAsCloud As DB.RevisionCloud = TryCast(CurrentElem, DB.RevisionCloud)

                If CurrentElemAsCloud Is Nothing = False Then

                    Dim RevisionParam As String = LabelUtils.GetLabelFor(CType(-1005201, BuiltInParameter))
                    Dim RevisionDate As String = LabelUtils.GetLabelFor(CType(-1005203, BuiltInParameter))

                    ReDim Preserve ListOfParameters(ArrayIterator)
                    ListOfParameters(ArrayIterator) = "Revision." & RevisionDate
                    ArrayIterator = ArrayIterator + 1

                    ReDim Preserve ListOfParameters(ArrayIterator)
                    ListOfParameters(ArrayIterator) = "Revision." & DocInPlaceInst
                    ArrayIterator = ArrayIterator + 1

                    ReDim Preserve ListOfParameters(ArrayIterator)
                    ListOfParameters(ArrayIterator) = "Revision." & RevisionParam
                    ArrayIterator = ArrayIterator + 1

                    CheckedForClouds = True

                End If

            End If

            ' Views add nothing here. The flag only triggers the two label additions after the
            ' loop.
            If CheckedForView = False Then

                Dim CurrentElemAsView As DB.View = TryCast(CurrentElem, DB.View)

                If CurrentElemAsView Is Nothing = False Then

                    CheckedForView = True

                End If

            End If

            ' The match is on the category's display name compared as text, and any exception
            ' while reading it is ignored for that element.
            If CheckedForViewRef = False Then

                Try

                    If CurrentElem.Category Is Nothing = False Then
                        If CurrentElem.Category.Name.ToString = "View Reference" Then
                            CheckedForViewRef = True
                        End If
                    End If

                Catch ex As Exception
                    CreationTimeString = ""
                End Try

            End If

            ' The key is recorded only after the type checks, so later elements with the same key
            ' are skipped at the key check.
            ReDim Preserve ListOfAllFamiliesString(FamilyArrayIterator)
            ListOfAllFamiliesString(FamilyArrayIterator) = FamilyName
            FamilyArrayIterator = FamilyArrayIterator + 1

            ' Instance parameter names are stored without a prefix. A name already present,
            ' whether a fixed entry or from an earlier element, is skipped, so each distinct name
            ' appears once.
            Dim CurInstParameterSetIterator As ParameterSetIterator = CurrentElem.Parameters.GetEnumerator

            While CurInstParameterSetIterator.MoveNext

                Dim CurInstParam As Parameter = CurInstParameterSetIterator.Current

                If Not CurInstParam.Definition Is Nothing Then

                    If Not ListOfParameters Is Nothing AndAlso Array.IndexOf(ListOfParameters, CurInstParam.Definition.Name) > -1 Then
                        Continue While
                    End If

                    ReDim Preserve ListOfParameters(ArrayIterator)
                    ListOfParameters(ArrayIterator) = CurInstParam.Definition.Name
                    ArrayIterator = ArrayIterator + 1

                End If

            End While

            ' Type-level names share the same namespace as instance names. A type parameter named
            ' like an instance parameter already listed is not added again.
            Dim CurTypeParameterSetIterator As ParameterSetIterator = GetTypeParameterSetIterator(CurrentElem, MyDoc)

            ' The helper returns Nothing when no type parameters are available, and the element
            ' then contributes instance names only.
            If Not CurTypeParameterSetIterator Is Nothing Then

                While CurTypeParameterSetIterator.MoveNext

                    Dim CurInstSymbParam As Parameter = CurTypeParameterSetIterator.Current

                    If Not CurInstSymbParam.Definition Is Nothing Then

                        If Not ListOfParameters Is Nothing AndAlso Array.IndexOf(ListOfParameters, CurInstSymbParam.Definition.Name) > -1 Then
                            Continue While
                        End If

                        ReDim Preserve ListOfParameters(ArrayIterator)
                        ListOfParameters(ArrayIterator) = CurInstSymbParam.Definition.Name
                        ArrayIterator = ArrayIterator + 1

                    End If

                End While

            End If

        Next


        ' The progress bar is hidden and reset to zero so the next call starts from a clean state.
        ' The label text is set and then hidden straight away.
        ProgressBar1.Visible = False
        ProgressBar1.Value = 0
        ProgressBar1.Refresh()

        FinishedLabel.Text = "Finished."
        FinishedLabel.Visible = False
        FinishedLabel.Refresh()


        ' The two view labels are added only when at least one selected element was a View, and
        ' each only if not already present.
        If CheckedForView = True And Array.IndexOf(ListOfParameters, DocInPlaceInst) <= -1 Then

            ReDim Preserve ListOfParameters(ArrayIterator)
            ListOfParameters(ArrayIterator) = DocInPlaceInst
            ArrayIterator = ArrayIterator + 1

        End If

        ThisTagText = LabelUtils.GetLabelFor(CType(-1005207, BuiltInParameter))

        If CheckedForView = True And Array.IndexOf(ListOfParameters, ThisTagText) <= -1 Then

            ReDim Preserve ListOfParameters(ArrayIterator)
            ListOfParameters(ArrayIterator) = ThisTagText
            ArrayIterator = ArrayIterator + 1

        End If

        ' OwnerView is offered only when an element in the View Reference category was seen.
        If CheckedForViewRef = True And Array.IndexOf(ListOfParameters, "OwnerView") <= -1 Then

            ReDim Preserve ListOfParameters(ArrayIterator)
            ListOfParameters(ArrayIterator) = "OwnerView"
            ArrayIterator = ArrayIterator + 1

        End If

        ' The returned array has no empty slots, because every append sets the slot it has just
        ' created.
        Return ListOfParameters

    End Function


    ''' <summary>
    ''' Gives the parameter set of the element's type. A FamilyInstance is resolved through its
    ''' Symbol, and any other element through GetTypeId. When the type cannot be resolved, or an
    ''' exception occurs, the function falls through without a Return and so yields Nothing, as any
    ''' VB function does.
    ''' </summary>
    Private Function GetTypeParameterSetIterator(ByVal CurrentElem As Element, ByVal MyDoc As Document) As DB.ParameterSetIterator

        Try

            Dim CurrentFamInst As FamilyInstance = TryCast(CurrentElem, FamilyInstance)

            If CurrentFamInst Is Nothing = False Then

                ' For family instances the symbol is read directly rather than through GetTypeId.
                Dim CurSymbolIterator As ParameterSetIterator = CurrentFamInst.Symbol.Parameters.GetEnumerator

                Return CurSymbolIterator

            Else

                Dim ElemTypeId As ElementId = CurrentElem.GetTypeId

                ' The type element is fetched from the element's own Document rather than the
                ' MyDoc argument, so an element from another document resolves its type there.
                If ElemTypeId Is Nothing = False Then

                    Dim CurrentType As Element = CurrentElem.Document.GetElement(ElemTypeId)

                    If CurrentType Is Nothing = False Then

                        Dim CurrentTypeParamSet As ParameterSet = CurrentType.Parameters
                        Dim CurTypeParameterSetIterator As ParameterSetIterator = CurrentTypeParamSet.GetEnumerator
                        Return CurTypeParameterSetIterator

                    End If

                End If

            End If

        Catch ex As Exception
            ' The exception is discarded, and the caller receives Nothing, which the main loop
            ' treats as having no type parameters.
            Dim CurrentText As String = ""
        End Try
    End Function

#End Region

End Class
