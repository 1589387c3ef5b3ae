' Helpers for an element tagging form: finding a model-space box for a view, testing two boxes for
' overlap, finding a tag type, deciding whether an element in a view should get a tag, and
' evaluating one text or numeric comparison. They share the form's document (MyDoc), the
' application (MyApp), the CheckBoxOnlyUntagged and CheckBoxDeleteExistingTags check boxes, and
' the ListOfPurgedElements list, which keeps its contents from one call to the next.
' CheckIfElementShouldBeTagged takes a tag type id of the kind GetTagIDFromLoadedTags returns. It
' resolves categories through GetCategoryFromString and runs up to four parameter conditions
' through PassCheck. When the delete option is checked it also deletes the element's existing
' tags, so it changes the document while it decides.
#Region "Namespaces"
Imports System
Imports System.Collections.Generic
Imports System.Linq
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Security.Cryptography
Imports System.Drawing

Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit
Imports Autodesk.Revit.Exceptions
#End Region

Partial Public Class ElementTagger
    Inherits System.Windows.Forms.Form


#Region "Methods"

    ''' <summary>
    ''' Chooses the box by the kind of view: any ViewPlan, then View3D, then ViewSection. Each other
    ''' view kind returns Nothing. ListOfLevels is read only for plan views whose bottom clip or cut
    ''' plane has no resolvable level.
    ''' </summary>
    Private Function GetBoundingBoxOfView(ByVal MyView As Autodesk.Revit.DB.View, ByVal ListOfLevels As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.DB.BoundingBoxXYZ

        'If the view is a floor plan
        Dim MyPlanView As Autodesk.Revit.DB.ViewPlan = TryCast(MyView, Autodesk.Revit.DB.ViewPlan)
        If MyPlanView Is Nothing Then
            'The view is not a floor plan (it could be a 3D view or a section view)

            'If the view is a 3D view
            Dim My3DView As Autodesk.Revit.DB.View3D = TryCast(MyView, Autodesk.Revit.DB.View3D)
            If My3DView IsNot Nothing Then
                Dim SB As Autodesk.Revit.DB.BoundingBoxXYZ = My3DView.GetSectionBox
                ' The section box corners are local to the box, so all eight are mapped into
                ' model coordinates and the extent around them is returned.
                Dim Corners As New List(Of Autodesk.Revit.DB.XYZ)
                ' Three nested two-value loops produce 2 x 2 x 2 = 8 corner points of the local
                ' box.
                For Each CX As Double In New Double() {SB.Min.X, SB.Max.X}
                    For Each CY As Double In New Double() {SB.Min.Y, SB.Max.Y}
                        For Each CZ As Double In New Double() {SB.Min.Z, SB.Max.Z}
                            Corners.Add(SB.Transform.OfPoint(New XYZ(CX, CY, CZ)))
                        Next
                    Next
                Next
                Dim ModelSB As New Autodesk.Revit.DB.BoundingBoxXYZ
                ' Taking the minimum and maximum per axis gives an axis-aligned box around the
                ' turned section box. For example, a local span of X 0..10 under a 90° turn about
                ' Z becomes a span of Y 0..10 in the result.
                ModelSB.Min = New XYZ(Corners.Min(Function(P) P.X), Corners.Min(Function(P) P.Y), Corners.Min(Function(P) P.Z))
                ModelSB.Max = New XYZ(Corners.Max(Function(P) P.X), Corners.Max(Function(P) P.Y), Corners.Max(Function(P) P.Z))
                Return ModelSB
            Else
                Dim MyCrossSectionView As Autodesk.Revit.DB.ViewSection = TryCast(MyView, Autodesk.Revit.DB.ViewSection)
                If MyCrossSectionView IsNot Nothing Then
                    Dim CB As Autodesk.Revit.DB.BoundingBoxXYZ = MyCrossSectionView.CropBox
                    Dim Tr As Autodesk.Revit.DB.Transform = CB.Transform
                    ' Only the two stored corners are transformed. When the transformed Min has
                    ' the larger X, the two points are swapped as a whole, so Y and Z follow the X
                    ' order. For example, Min at X=20 and Max at X=5 are exchanged.
                    Dim Min As Autodesk.Revit.DB.XYZ = Tr.OfPoint(CB.Min)
                    Dim Max As Autodesk.Revit.DB.XYZ = Tr.OfPoint(CB.Max)
                    If Min.X <= Max.X Then
                        CB.Min = Min
                        CB.Max = Max
                    Else
                        CB.Min = Max
                        CB.Max = Min
                    End If
                    Return CB
                Else
                    ' Views of any other kind give no box, so callers must handle Nothing.
                    Return Nothing
                End If
            End If
        Else

            'First, get elevation of the bottom of the view range...
            Dim curViewRange As Autodesk.Revit.DB.PlanViewRange = MyPlanView.GetViewRange()
            ' The bottom clip plane gives the lower bound and the cut plane gives the upper
            ' bound. When a plane has no level, the lowest
            ' level in ListOfLevels is used and 20 extra units are added below it.
            Dim bottomClipLevelId As ElementId = curViewRange.GetLevelId(PlanViewPlane.BottomClipPlane)
            ' The offset is read from the view range even when its level cannot be found and a
            ' level from ListOfLevels is used in its place.
            Dim bottomClipOffset As Double = curViewRange.GetOffset(PlanViewPlane.BottomClipPlane)
            Dim BottomClipLevel As Autodesk.Revit.DB.Level = MyDoc.GetElement(bottomClipLevelId)
            Dim BottomClipLevelPlaceHolder As Double = 0
            If BottomClipLevel Is Nothing Then
                ' The placeholder is a 0/1 multiplier. It turns on the 20-unit margin below in the
                ' elevation formula only when a level had to be picked from ListOfLevels.
                BottomClipLevelPlaceHolder = 1
                Dim TempMinimumLevelElevation As Double = -1
                ' ListOfLevels must be non-empty and hold only Level elements. Otherwise the
                ' level stays Nothing and reading its elevation throws. A level still Nothing
                ' marks that no level has been seen yet.
                For Each MyLevel As Autodesk.Revit.DB.Element In ListOfLevels
                    Dim MyLevel2 As Autodesk.Revit.DB.Level = TryCast(MyLevel, Autodesk.Revit.DB.Level)
                    ' On the first pass BottomClipLevel is still Nothing, so the first level is
                    ' always taken. After that, only a lower elevation replaces it. For levels at
                    ' 10, 0 and 30, the level at 0 is kept.
                    If BottomClipLevel Is Nothing OrElse MyLevel2.ProjectElevation < TempMinimumLevelElevation Then
                        TempMinimumLevelElevation = MyLevel2.ProjectElevation
                        BottomClipLevel = MyLevel2
                    End If
                Next
            End If
            ' Example: the bottom clip plane has no level, the lowest listed level is at 0, and
            ' the offset is 0, giving 0 + 0 - 1 * 20 = -20. With a real level at 12 and offset -2,
            ' the result is 12 - 2 - 0 = 10.
            Dim MinViewRangeElevation As Double = BottomClipLevel.ProjectElevation + bottomClipOffset - BottomClipLevelPlaceHolder * 20

            'Second, get elevation of the top of the view range...
            Dim cutLevelId As ElementId = curViewRange.GetLevelId(PlanViewPlane.CutPlane)
            Dim cutOffset As Double = curViewRange.GetOffset(PlanViewPlane.CutPlane)
            Dim CutLevel As Autodesk.Revit.DB.Level = MyDoc.GetElement(cutLevelId)
            Dim CutLevelPlaceHolder As Double = 0
            ' Mirrors the bottom-clip lookup. When the cut plane has no level, the highest level
            ' in ListOfLevels is used, and the margin is added above it instead of below.
            If CutLevel Is Nothing Then
                CutLevelPlaceHolder = 1
                Dim TempMaximumLevelElevation As Double = -1
                For Each MyLevel As Autodesk.Revit.DB.Element In ListOfLevels
                    Dim MyLevel2 As Autodesk.Revit.DB.Level = TryCast(MyLevel, Autodesk.Revit.DB.Level)
                    ' The first level is always accepted while CutLevel is Nothing. After that,
                    ' only a higher elevation replaces it.
                    If CutLevel Is Nothing OrElse MyLevel2.ProjectElevation > TempMaximumLevelElevation Then
                        TempMaximumLevelElevation = MyLevel2.ProjectElevation
                        CutLevel = MyLevel2
                    End If
                Next
            End If
            ' Example: the cut plane has no level, the highest level is at 30, and the offset is
            ' 4, giving 30 + 4 + 1 * 20 = 54.
            Dim MaxViewRangeElevation As Double = CutLevel.ProjectElevation + cutOffset + CutLevelPlaceHolder * 20

            'Third, make sure the min-max elevations are right.
            If MaxViewRangeElevation < MinViewRangeElevation Then
                ' Swapping keeps the minimum elevation at or below the maximum when the offsets
                ' put the cut plane below the bottom clip plane.
                Dim PlaceHolder As Double = MaxViewRangeElevation
                MaxViewRangeElevation = MinViewRangeElevation
                MinViewRangeElevation = PlaceHolder
            End If

            'Get the current bounding box (crop box)
            If MyView.CropBoxActive = True Then
                'If the box is already active then just use it
                Dim CurrentBounds As Autodesk.Revit.DB.BoundingBoxXYZ = MyView.CropBox
                ' An active crop box keeps its own X and Y extents. Only its Z range is replaced
                ' by the view range elevations.
                CurrentBounds.Min = New XYZ(CurrentBounds.Min.X, CurrentBounds.Min.Y, MinViewRangeElevation)
                CurrentBounds.Max = New XYZ(CurrentBounds.Max.X, CurrentBounds.Max.Y, MaxViewRangeElevation)
                Return CurrentBounds
            Else
                'Get the X and Y extents
                Dim TempMinX As Double = -100
                Dim TempMaxX As Double = 300
                Dim TempMinY As Double = -100
                Dim TempMaxY As Double = 300
                ' The first usable element overwrites the default -100..300 extents instead of
                ' merging with them. So the defaults survive only when no element in the view
                ' qualifies.
                Dim FirstInstanceFound As Boolean = True
                Try
                    ' A collector built with the view id returns only elements that are visible in
                    ' that view.
                    Dim MyCollector As New Autodesk.Revit.DB.FilteredElementCollector(MyDoc, MyView.Id)
                    For Each MyElement As Autodesk.Revit.DB.Element In MyCollector.ToElements()
                        ' Elements without a category and elements with no box in this view are
                        ' skipped, so they add nothing to the extents.
                        If MyElement.Category Is Nothing Then
                            Continue For
                        End If
                        Dim MyBoundingBox As Autodesk.Revit.DB.BoundingBoxXYZ = MyElement.get_BoundingBox(MyView)
                        If MyBoundingBox Is Nothing Then
                            Continue For
                        End If
                        ' Boxes whose corners coincide have no size and would only pull the
                        ' extents toward a single point, so they are skipped.
                        If MyBoundingBox.Min.IsAlmostEqualTo(MyBoundingBox.Max) Then
                            Continue For
                        End If
                        If FirstInstanceFound Then
                            TempMinX = MyBoundingBox.Min.X
                            TempMaxX = MyBoundingBox.Max.X
                            TempMinY = MyBoundingBox.Min.Y
                            TempMaxY = MyBoundingBox.Max.Y
                            FirstInstanceFound = False
                        Else
                            If MyBoundingBox.Max.X > TempMaxX Then
                                TempMaxX = MyBoundingBox.Max.X
                            End If
                            If MyBoundingBox.Min.X < TempMinX Then
                                TempMinX = MyBoundingBox.Min.X
                            End If
                            If MyBoundingBox.Max.Y > TempMaxY Then
                                TempMaxY = MyBoundingBox.Max.Y
                            End If
                            If MyBoundingBox.Min.Y < TempMinY Then
                                TempMinY = MyBoundingBox.Min.Y
                            End If
                        End If


                    Next

                Catch ex As System.Exception
                    ' Any exception ends the scan. The extents gathered up to that point are kept
                    ' and still padded below.
                    Dim MyInt As String = ""
                End Try

                ' A 10-unit margin is added on every side. When no element qualified, the result
                ' spans -110..310 in both X and Y.
                TempMinX = TempMinX - 10
                TempMaxX = TempMaxX + 10
                TempMinY = TempMinY - 10
                TempMaxY = TempMaxY + 10

                'Return
                Dim CurrentBounds As New Autodesk.Revit.DB.BoundingBoxXYZ
                ' The new box has no transform set. Its Z range always comes from the plan's view
                ' range.
                CurrentBounds.Min = New XYZ(TempMinX, TempMinY, MinViewRangeElevation)
                CurrentBounds.Max = New XYZ(TempMaxX, TempMaxY, MaxViewRangeElevation)
                Return CurrentBounds
            End If

        End If

    End Function

    ''' <summary>
    ''' Two boxes overlap only if their ranges overlap on X, Y and Z. A range counts as overlapping
    ''' when an end of one lies strictly inside the other, or when both ranges are identical. Ranges
    ''' that only touch at a shared end do not overlap.
    ''' </summary>
    Private Function BoundingBoxesOverlap(ByVal BoundingBoxA As Autodesk.Revit.DB.BoundingBoxXYZ, ByVal BoundingBoxB As Autodesk.Revit.DB.BoundingBoxXYZ) As Boolean

        ' Each axis is put in order first, so a box whose Min lies above its Max on some axis
        ' still compares correctly.
        Dim AMinX As Double = Math.Min(BoundingBoxA.Min.X, BoundingBoxA.Max.X)
        Dim AMinY As Double = Math.Min(BoundingBoxA.Min.Y, BoundingBoxA.Max.Y)
        Dim AMinZ As Double = Math.Min(BoundingBoxA.Min.Z, BoundingBoxA.Max.Z)
        Dim AMaxX As Double = Math.Max(BoundingBoxA.Min.X, BoundingBoxA.Max.X)
        Dim AMaxY As Double = Math.Max(BoundingBoxA.Min.Y, BoundingBoxA.Max.Y)
        Dim AMaxZ As Double = Math.Max(BoundingBoxA.Min.Z, BoundingBoxA.Max.Z)

        Dim BMinX As Double = Math.Min(BoundingBoxB.Min.X, BoundingBoxB.Max.X)
        Dim BMinY As Double = Math.Min(BoundingBoxB.Min.Y, BoundingBoxB.Max.Y)
        Dim BMinZ As Double = Math.Min(BoundingBoxB.Min.Z, BoundingBoxB.Max.Z)
        Dim BMaxX As Double = Math.Max(BoundingBoxB.Min.X, BoundingBoxB.Max.X)
        Dim BMaxY As Double = Math.Max(BoundingBoxB.Min.Y, BoundingBoxB.Max.Y)
        ' Example on X: A spans 0..10 and B spans 0..5. B's maximum of 5 lies strictly inside A,
        ' so X passes. A at 0..5 and B at 5..10 fail, because every comparison is strict. The
        ' function returns False at the first axis that fails, so Z is tested only after X and Y
        ' pass.
        Dim BMaxZ As Double = Math.Max(BoundingBoxB.Min.Z, BoundingBoxB.Max.Z)

        'Test X
        If (AMinX > BMinX And AMinX < BMaxX) Or (AMaxX > BMinX And AMaxX < BMaxX) Or (BMinX > AMinX And BMinX < AMaxX) Or (BMaxX > AMinX And BMaxX < AMaxX) Or (AMinX = BMinX And AMaxX = BMaxX) Then
            'Test Y
            If (AMinY > BMinY And AMinY < BMaxY) Or (AMaxY > BMinY And AMaxY < BMaxY) Or (BMinY > AMinY And BMinY < AMaxY) Or (BMaxY > AMinY And BMaxY < AMaxY) Or (AMinY = BMinY And AMaxY = BMaxY) Then
                'Test Z
                If (AMinZ > BMinZ And AMinZ < BMaxZ) Or (AMaxZ > BMinZ And AMaxZ < BMaxZ) Or (BMinZ > AMinZ And BMinZ < AMaxZ) Or (BMaxZ > AMinZ And BMaxZ < AMaxZ) Or (AMinZ = BMinZ And AMaxZ = BMaxZ) Then
                    'Since they overlap on all three axes, then the bounding boxes overlap
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Finds the loaded family type whose "[family]type" text equals the property's FamilyType.
    ''' Returns Nothing when the category text cannot be resolved or when no type matches.
    ''' </summary>
    Private Function GetTagIDFromLoadedTags(ByVal CurrentTagCreationProperty As TagCreationProperty) As ElementId

        'Get the best Category match
        Dim CurrentCategory As Autodesk.Revit.DB.Category = GetCategoryFromString(CurrentTagCreationProperty.Category)
        If CurrentCategory Is Nothing Then
            Return Nothing
        End If

        'Get the list of CurrentTag Types
        Dim TagFilter1 As New ElementCategoryFilter(CurrentCategory.Id)
        ' Both filters must pass: the element must be a family type, and it must belong to the
        ' category resolved from the property's Category text.
        Dim TagFilter2 As New ElementClassFilter(GetType(Autodesk.Revit.DB.FamilySymbol))
        Dim TagFilter As New LogicalAndFilter(TagFilter1, TagFilter2)
        Dim TagCollector As New FilteredElementCollector(MyDoc)
        Dim TagCollection As ICollection(Of Element) = TagCollector.WherePasses(TagFilter).ToElements()
        Dim TagRowsInExcel As Integer = 0
        For Each CurrentTagObject In TagCollection

            Try

                'Check if the tag is a type
                Dim CurrentTag As ElementType = TryCast(CurrentTagObject, ElementType)
                If CurrentTag IsNot Nothing Then
                    Dim ListBoxTagType As String = CurrentTagCreationProperty.FamilyType
                    ' Example: family "Door Tag" with type "Standard" gives "[Door Tag]Standard".
                    ' The comparison is exact and case-sensitive.
                    Dim DropDownTagType As String = "[" + CurrentTag.FamilyName + "]" + CurrentTag.Name
                    If ListBoxTagType = DropDownTagType Then
                        ' The first matching type is returned, so later types with the same text
                        ' are never reached.
                        Return CurrentTagObject.Id
                    End If
                End If

            Catch ex As System.Exception
                ' An error on one type is shown in a message box, and the loop moves on to the
                ' next type.
                MsgBox("Error 2f:  " + ex.Message.ToString)
            End Try

        Next CurrentTagObject
        Return Nothing

    End Function

    ''' <summary>
    ''' Returns True when the element in this view should get a tag of the given type. The checks
    ''' run in this order: the tag type resolves, the category names fit, the element's existing
    ''' tags in the view, and then the property's parameter conditions. When the delete option is
    ''' checked, it may delete the element's existing tags before returning True.
    ''' </summary>
    Private Function CheckIfElementShouldBeTagged(ByVal CurrentElementViewPair As ElementViewPair, ByVal CurrentTagCreationProperty As TagCreationProperty, ByVal CurrentTagElementID As ElementId) As Boolean

        Dim MyGeneralTools As New GeneralTools
        Dim Param1Value As String = ""
        Dim Param2Value As String = ""
        Dim Param3Value As String = ""
        Dim Param4Value As String = ""
        Dim Param1Match As Boolean = False
        Dim Param2Match As Boolean = False
        Dim Param3Match As Boolean = False
        Dim Param4Match As Boolean = False

        Try

            'Check if the CurrentElementViewPair and the CurrentTagElementID are compatible and of the same type
            Dim CurrentTagElement As Autodesk.Revit.DB.Element = MyDoc.GetElement(CurrentTagElementID)
            ' A tag type id that does not resolve to an element, or that resolves to one with no
            ' category, means no tag.
            If CurrentTagElement Is Nothing Then
                Return False
            Else
                If CurrentTagElement.Category Is Nothing Then
                    Return False
                End If
            End If
            Dim CurrentTagElementCategoryName As String = CurrentTagElement.Category.Name.ToString
            If CurrentElementViewPair.Elem.Category Is Nothing Then
                Return False
            End If
            Dim CurrentCategoryName As String = CurrentElementViewPair.Elem.Category.Name.ToString
            ' The category-name check below runs only when the application language is US or UK
            ' English. For any other language this check is skipped.
            Select Case MyApp.Application.Language
                Case Autodesk.Revit.ApplicationServices.LanguageType.English_USA, Autodesk.Revit.ApplicationServices.LanguageType.English_GB
                    'Check for exceptions to the naming scheme in English
                    If CurrentCategoryName = "Analytical Foundation Slabs" And CurrentTagElementCategoryName = "Analytical Slab Foundation Tags" Then
                        'OK
                    ElseIf CurrentCategoryName = "Assemblies" And CurrentTagElementCategoryName = "Assembly Tags" Then
                        'OK
                    ElseIf CurrentCategoryName = "Duct Accessories" And CurrentTagElementCategoryName = "Duct Accessory Tags" Then
                        'OK
                    ElseIf CurrentCategoryName = "Pipe Accessories" And CurrentTagElementCategoryName = "Pipe Accessory Tags" Then
                        'OK
                    ElseIf CurrentCategoryName = "Structural Trusses" And CurrentTagElementCategoryName = "Structural Truss Tags" Then
                        'OK
                    ElseIf CurrentCategoryName = "HVAC Zones" And CurrentTagElementCategoryName = "Zone Tags" Then
                        'OK
                    Else
                        ' Outside the six named pairs, the tag category name must contain the
                        ' element category name minus its last character. Names of one character
                        ' or less skip this test.
                        If CurrentCategoryName.Length > 1 And CurrentTagElementCategoryName.Length > 1 Then
                            'Get the best Category match
                            Dim CurrentCategory As Autodesk.Revit.DB.Category = GetCategoryFromString(CurrentTagCreationProperty.Category)
                            If CurrentCategory Is Nothing Then
                                Return False
                            End If
                            ' Example: the element category "Doors" becomes "Door", which "Door
                            ' Tags" contains, so the check passes. "Walls" becomes "Wall", which
                            ' "Door Tags" does not contain, so the result is False.
                            If CurrentTagElementCategoryName.Contains(CurrentCategoryName.Substring(0, CurrentCategoryName.Length - 1)) = False Then
                                Return False
                            End If
                        End If
                    End If
                Case Else
            End Select

            'If the Element already has a tag of the same type in the view, then do not tag
            Dim ElementAlreadyHasTag As Boolean = False

            ' Holds the ids of tags in this view that are already attached to the element. It is
            ' filled only while the delete option is checked, and without duplicates.
            Dim ListOfIDsOfTagsToDeleteBecauseTheyHaveNoHosts As New List(Of ElementId)
            ' Only tag instances placed in this view are examined. Tag types are excluded.
            Dim CollectorView As New Autodesk.Revit.DB.FilteredElementCollector(MyDoc, CurrentElementViewPair.View.Id)
            Dim CollectorView2 As Autodesk.Revit.DB.FilteredElementCollector = CollectorView.OfClass(GetType(Autodesk.Revit.DB.IndependentTag))
            Dim CollectorView3 As System.Collections.Generic.ICollection(Of Autodesk.Revit.DB.Element) = CollectorView2.WhereElementIsNotElementType.ToElements
            For Each CurrentTagObject In CollectorView3
                ' The collector was limited to IndependentTag, so each element converts to that
                ' type.
                Dim CurrentTag As Autodesk.Revit.DB.IndependentTag = CurrentTagObject

                'If the current object is not of type "IndependentTag", then CONTINUE
                If CurrentTag Is Nothing Then
                    Continue For
                End If

                ' Only the first tagged element of each tag is compared with the element. Tags
                ' with no local tagged ids are skipped.
                If CurrentTag.GetTaggedLocalElementIds.Count > 0 Then
                    'Copy the required "HashSet<ElementIDs>" into a "List<ElementIDs> so that it can be read
                    Dim TaggedLocalElementIDsList As New List(Of ElementId)
                    TaggedLocalElementIDsList.AddRange(CurrentTag.GetTaggedLocalElementIds)
                    Dim TempID As ElementId = TaggedLocalElementIDsList.First
                    ' An id of -1 is Revit's invalid id. In that case the id of the first element
                    ' inside the linked model is compared with the element's id instead.
                    If TempID = New ElementId(-1) Then
                        'If "GetTaggedLocalElementIds" returns "-1", then use the linked element ID of the first tagged element instead
                        If CurrentTag.GetTaggedElementIds.Count > 0 Then
                            'Copy the required "HashSet<LinkElementIDs>" into a "List<LinkElementIDs> so that it can be read
                            Dim TaggedElementIDsList As New List(Of Autodesk.Revit.DB.LinkElementId)
                            TaggedElementIDsList.AddRange(CurrentTag.GetTaggedElementIds)
                            'Create a "TemporaryLinkElementId" object
                            Dim TemporaryLinkElementId As LinkElementId = TaggedElementIDsList(0)
                            'The LinkedElementId is an ElementId() - NOT a LinkElementId() - so it can be compared as a normal Id
                            TempID = TemporaryLinkElementId.LinkedElementId
                        End If
                    End If

                    ' When the element is already tagged, the options apply in this order: "only
                    ' untagged" rejects it at once; otherwise "delete existing" collects the tag;
                    ' otherwise a tag of the same type rejects it. A tag of a different type does
                    ' not block tagging.
                    If TempID = CurrentElementViewPair.Elem.Id Then
                        ElementAlreadyHasTag = True
                        If CheckBoxOnlyUntagged.Checked = True Then
                            Return False
                        Else
                            If CheckBoxDeleteExistingTags.Checked = True Then
                                'Collect the existing tags of the element so that they can be deleted before the new tag is placed
                                If ListOfIDsOfTagsToDeleteBecauseTheyHaveNoHosts.Contains(CurrentTag.Id) = False Then
                                    ListOfIDsOfTagsToDeleteBecauseTheyHaveNoHosts.Add(CurrentTag.Id)
                                End If
                            Else
                                If CurrentTag.GetTypeId() = CurrentTagElementID Then
                                    Return False
                                End If
                            End If
                        End If
                    End If

                End If

            Next CurrentTagObject

            'If there are no existing tags to delete, then mark the element as already purged
            If ListOfIDsOfTagsToDeleteBecauseTheyHaveNoHosts.Count = 0 Then
                ' Elements in the shared ListOfPurgedElements never reach the delete calls below
                ' again. So an element with nothing to delete now keeps any tags that later calls
                ' create for it.
                If ListOfPurgedElements.Contains(CurrentElementViewPair.Elem) = False Then
                    ListOfPurgedElements.Add(CurrentElementViewPair.Elem)
                End If
            End If

            'Check if the combination of parameters in the current row of the excel sheet tagger is a match for the element.
            'If the Parameters are all passed (for loop), then tag it
            If CurrentTagCreationProperty.OnlyTagIf = True Then
                ' An empty first parameter means the row has no conditions, so the element is
                ' tagged after any pending deletion.
                If CurrentTagCreationProperty.Param1 = "" Then
                    If CheckBoxDeleteExistingTags.Checked = True Then
                        If ListOfIDsOfTagsToDeleteBecauseTheyHaveNoHosts.Count > 0 Then
                            If ListOfPurgedElements.Contains(CurrentElementViewPair.Elem) = False Then
                                ListOfPurgedElements.Add(CurrentElementViewPair.Elem)
                                ' Deleting changes the document, so a Revit transaction must be
                                ' open when this method runs. Old tags are removed before True is
                                ' returned, so the new tag is placed after the deletion.
                                MyDoc.Delete(ListOfIDsOfTagsToDeleteBecauseTheyHaveNoHosts)
                            End If
                        End If
                    End If
                    Return True
                Else
                    ' A Nothing value is treated as empty text. For numeric operators, PassCheck
                    ' reads empty text as 0.
                    Param1Value = MyGeneralTools.GetParameterOrPropertyValue(CurrentElementViewPair.Elem, CurrentTagCreationProperty.Param1, MyDoc, "Either", MyDoc)
                    If Param1Value Is Nothing Then
                        Param1Value = ""
                    End If
                    If Not Param1Value Is Nothing Then
                        Param1Match = PassCheck(CurrentTagCreationProperty.Param1Operator, Param1Value, CurrentTagCreationProperty.CompareValue1)
                    End If
                    ' This branch ends the check early. If the first condition passed and there is
                    ' no second, the result is True. If the first failed and there is no second,
                    ' or OR is off, the result is False. If the first failed, a second exists and
                    ' OR is on, it falls through to evaluate the second.
                    If CurrentTagCreationProperty.Param2 = "" Or Param1Match = False Then
                        If Param1Match = True Then
                            'Delete the existing tags of the element before the new tag is placed
                            If CheckBoxDeleteExistingTags.Checked = True Then
                                If ListOfIDsOfTagsToDeleteBecauseTheyHaveNoHosts.Count > 0 Then
                                    If ListOfPurgedElements.Contains(CurrentElementViewPair.Elem) = False Then
                                        ListOfPurgedElements.Add(CurrentElementViewPair.Elem)
                                        MyDoc.Delete(ListOfIDsOfTagsToDeleteBecauseTheyHaveNoHosts)
                                    End If
                                End If
                            End If

                            Return Param1Match
                        Else
                            If CurrentTagCreationProperty.Param2 = "" And Param1Match = False Then
                                'End the function since the first condition is not a match and there are no more conditions to check
                                Return Param1Match
                            Else
                                If CurrentTagCreationProperty.UseORforParams = False Then
                                    'End the function since the first condition is not a match and the "OR" has not been enabled so there is no point to continue
                                    Return Param1Match
                                End If
                            End If
                        End If
                    End If
                    ' With OR on, conditions 1 and 2 are combined by OR, and the result is then
                    ' ANDed with conditions 3 and 4. Example: condition 1 fails, condition 2
                    ' passes, and conditions 3 and 4 are empty, so the result is True.
                    If Param1Match = True And CurrentTagCreationProperty.UseORforParams = True Then
                        Param2Match = True
                    End If
                    ' Without OR, condition 2 is evaluated only after condition 1 passed, so the
                    ' first two conditions are ANDed.
                    If Param2Match = False Then
                        Param2Value = MyGeneralTools.GetParameterOrPropertyValue(CurrentElementViewPair.Elem, CurrentTagCreationProperty.Param2, MyDoc, "Either", MyDoc)
                        If Param2Value Is Nothing Then
                            Param2Value = ""
                        End If
                        If Not Param2Value Is Nothing Then
                            Param2Match = PassCheck(CurrentTagCreationProperty.Param2Operator, Param2Value, CurrentTagCreationProperty.CompareValue2)
                        End If
                    End If
                    If Param2Match = True Then
                        ' An empty third or fourth parameter counts as a match. These two
                        ' conditions are always ANDed, even when OR is on.
                        If CurrentTagCreationProperty.Param3 = "" Then
                            Param3Match = True
                        Else
                            Param3Value = MyGeneralTools.GetParameterOrPropertyValue(CurrentElementViewPair.Elem, CurrentTagCreationProperty.Param3, MyDoc, "Either", MyDoc)
                            If Param3Value Is Nothing Then
                                Param3Value = ""
                            End If
                            If Not Param3Value Is Nothing Then
                                Param3Match = PassCheck(CurrentTagCreationProperty.Param3Operator, Param3Value, CurrentTagCreationProperty.CompareValue3)
                            End If
                        End If
                        If Param3Match = True Then
                            If CurrentTagCreationProperty.Param4 = "" Then
                                Param4Match = True
                            Else
                                Param4Value = MyGeneralTools.GetParameterOrPropertyValue(CurrentElementViewPair.Elem, CurrentTagCreationProperty.Param4, MyDoc, "Either", MyDoc)
                                If Param4Value Is Nothing Then
                                    Param4Value = ""
                                End If
                                If Not Param4Value Is Nothing Then
                                    Param4Match = PassCheck(CurrentTagCreationProperty.Param4Operator, Param4Value, CurrentTagCreationProperty.CompareValue4)
                                End If
                            End If
                        End If
                    End If
                End If
            Else
                'Since "OnlyTagIf" is set to "FALSE" it means that "tag all" has been selected from the Excel form and all parameters are thus a match
                Param4Match = True
            End If

            'Delete the existing tags of the element before the new tag is placed
            If Param4Match = True Then
                ' Pending deletions are carried out only when the final result is a match, so
                ' rejected elements keep their tags.
                If CheckBoxDeleteExistingTags.Checked = True Then
                    If ListOfIDsOfTagsToDeleteBecauseTheyHaveNoHosts.Count > 0 Then
                        If ListOfPurgedElements.Contains(CurrentElementViewPair.Elem) = False Then
                            ListOfPurgedElements.Add(CurrentElementViewPair.Elem)
                            MyDoc.Delete(ListOfIDsOfTagsToDeleteBecauseTheyHaveNoHosts)
                        End If
                    End If
                End If
            End If

            'Return result
            Return Param4Match

        Catch ex As System.Exception
            Dim MyStr As String = ""
            ' Any exception gives False. This includes a non-numeric value under a numeric
            ' operator in PassCheck. Tags deleted earlier in the call stay deleted.
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Applies one named operator to the element's value and the row's compare value. The operator
    ''' text must match exactly, including case. Any other operator text falls through to the
    ''' trimmed equality test at the end.
    ''' </summary>
    Private Function PassCheck(ByVal Param2Operator As String, ByVal ValueToCheck2 As String, ByVal CompareValue2 As String) As Boolean

        Dim ResultToReturn As Boolean = False

        'Compare the two values based on comparison criteria 
        If Param2Operator = "contains" Then
            ' Text operators lower-case both sides first, so "Door" contains "DO".
            If ValueToCheck2.ToLower.Contains(CompareValue2.ToLower) Then
                ResultToReturn = True
            End If
        ElseIf Param2Operator = "begins with" Then
            If ValueToCheck2.ToLower.StartsWith(CompareValue2.ToLower) Then
                ResultToReturn = True
            End If
        ElseIf Param2Operator = "does not begin with" Then
            ' The negated operators set the result only when the positive test fails.
            If ValueToCheck2.ToLower.StartsWith(CompareValue2.ToLower) Then
            Else
                ResultToReturn = True
            End If
        ElseIf Param2Operator = "ends with" Then
            If ValueToCheck2.ToLower.EndsWith(CompareValue2.ToLower) Then
                ResultToReturn = True
            End If
        ElseIf Param2Operator = "does not end with" Then
            If ValueToCheck2.ToLower.EndsWith(CompareValue2.ToLower) Then
            Else
                ResultToReturn = True
            End If
        ElseIf Param2Operator = "is greater than" Then
            Dim tempValue As Decimal
            ' The comparison is numeric only when the compare value parses as a Decimal. Otherwise
            ' it falls back to a text comparison.
            Dim tempBoolean As Boolean = Decimal.TryParse(CompareValue2, tempValue)
            If tempBoolean = True Then
                If ValueToCheck2 = "" Then
                    ValueToCheck2 = "0"
                End If
                ' Example: "12" is greater than "9" numerically. The CType conversion throws when
                ' the value is not numeric text, for example "abc".
                If CType(ValueToCheck2, Double) > CType(CompareValue2, Double) Then
                    ResultToReturn = True
                End If
            Else
                ' Text fallback example: "C" > "B" is True. This uses Visual Basic string
                ' ordering, so "10" < "9" as text.
                If ValueToCheck2 > CompareValue2 Then
                    ResultToReturn = True
                End If
            End If
        ElseIf Param2Operator = "is greater than or equal to" Then
            Dim tempValue As Decimal
            Dim tempBoolean As Boolean = Decimal.TryParse(CompareValue2, tempValue)
            If tempBoolean = True Then
                If ValueToCheck2 = "" Then
                    ValueToCheck2 = "0"
                End If
                If CType(ValueToCheck2, Double) >= CType(CompareValue2, Double) Then
                    ResultToReturn = True
                End If
            Else
                If ValueToCheck2 >= CompareValue2 Then
                    ResultToReturn = True
                End If
            End If
        ElseIf Param2Operator = "is less than" Then
            Dim tempValue As Decimal
            Dim tempBoolean As Boolean = Decimal.TryParse(CompareValue2, tempValue)
            If tempBoolean = True Then
                If ValueToCheck2 = "" Then
                    ValueToCheck2 = "0"
                End If
                If CType(ValueToCheck2, Double) < CType(CompareValue2, Double) Then
                    ResultToReturn = True
                End If
            Else
                If ValueToCheck2 < CompareValue2 Then
                    ResultToReturn = True
                End If
            End If
        ElseIf Param2Operator = "is less than or equal to" Then
            Dim tempValue As Decimal
            Dim tempBoolean As Boolean = Decimal.TryParse(CompareValue2, tempValue)
            If tempBoolean = True Then
                If ValueToCheck2 = "" Then
                    ValueToCheck2 = "0"
                End If
                If CType(ValueToCheck2, Double) <= CType(CompareValue2, Double) Then
                    ResultToReturn = True
                End If
            Else
                If ValueToCheck2 <= CompareValue2 Then
                    ResultToReturn = True
                End If
            End If
        ElseIf Param2Operator = "does not equal" Then
            ' "does not equal" compares lower-cased values without trimming. The default equality
            ' test below also trims spaces, so " a" equals "A" there.
            If Not (ValueToCheck2.ToLower = CompareValue2.ToLower) Then ResultToReturn = True
        ElseIf Param2Operator = "does not contain" Then
            If ValueToCheck2.ToLower.Contains(CompareValue2.ToLower) Then
            Else
                ResultToReturn = True
            End If
        Else
            ' This is the default test for any unmatched operator: equality after lower-casing and
            ' trimming both sides.
            If ValueToCheck2.ToLower.Trim = CompareValue2.ToLower.Trim Then ResultToReturn = True
        End If

        Return ResultToReturn

    End Function

#End Region

End Class
