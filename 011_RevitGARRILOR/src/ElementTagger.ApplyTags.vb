' Creates Revit tags in bulk from the tagger form. One click handler gathers element-and-view
' pairs, picks the tag settings to apply, and places an independent tag for each pair and setting
' inside a single transaction. Pairs come from the active view, from views chosen in a selector
' dialog, or from the current selection. When links are included, pairs also come from linked
' documents that are open in the session, kept only where their box overlaps the view's box. A
' helper maps a linked element's bounding box into host coordinates for that overlap test, and the
' handler leans on form members such as MyDoc, MyUIDoc, AllTagCreationProperties and HasCancelled.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Security.Cryptography
Imports System.Windows.Forms
Imports Autodesk.Revit
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

Partial Public Class ElementTagger
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Works in three phases: build MyElementViewPairs, build MyTagCreations, then try every
    ''' setting on every pair inside one transaction. The view selector dialog can return early
    ''' before any model change. Once the transaction is open, exceptions raised while creating or
    ''' configuring a tag are collected as messages rather than thrown.
    ''' </summary>
    Private Sub ButtonApplyTags_Click(sender As Object, e As EventArgs) Handles ButtonApplyTags.Click
        CancelButton.Enabled = True
        Dim Col1 As FilteredElementCollector = New Autodesk.Revit.DB.FilteredElementCollector(MyDoc)
        ' Link instances are collected even when links are excluded, but they are only read in the
        ' link branches, where each open linked document is matched to an instance by name prefix.
        Dim ListOfLinkInstances = Col1.OfCategory(DB.BuiltInCategory.OST_RvtLinks).OfClass(GetType(Autodesk.Revit.DB.RevitLinkInstance)).ToElements()
        Dim ColLinks As Autodesk.Revit.DB.FilteredElementCollector = New Autodesk.Revit.DB.FilteredElementCollector(MyDoc)
        Dim IncludeLinks As Boolean = CheckBoxIncludeLinks.Checked
        ' Host pairs carry this transform; linked pairs carry the transform found for their own
        ' document instead.
        Dim MyDocTransform As Autodesk.Revit.DB.Transform = GetLinkTransform(MyDoc)
        Dim MyElementViewPairs As New List(Of ElementViewPair)
        Dim GenTools As New GeneralTools()
        Dim LinkLevels As ElementSet
        Dim myViewBoundingBox As Autodesk.Revit.DB.BoundingBoxXYZ
        Dim OpenDocs As DB.DocumentSet = New Autodesk.Revit.DB.DocumentSet()
        ' OpenDocs gets each open document whose title begins a link type's name; only the prefix
        ' is tested, so a document titled "Core" would also match a type named "Core Shell".
        If IncludeLinks Then
            Dim ListOfRevitLinkTypes = ColLinks.OfCategory(BuiltInCategory.OST_RvtLinks).OfClass(GetType(DB.RevitLinkType)).ToElements()
            For Each curLink In ListOfRevitLinkTypes
                ' A failure on one link type, such as a cast that yields Nothing, is swallowed so
                ' the remaining types are still scanned.
                Try
                    Dim curLinkType As Autodesk.Revit.DB.RevitLinkType = TryCast(curLink, Autodesk.Revit.DB.RevitLinkType)
                    For Each curDoc As Autodesk.Revit.DB.Document In MyApp.Application.Documents
                        If curLinkType.Name.StartsWith(curDoc.Title) Then
                            OpenDocs.Insert(curDoc)
                            Exit For
                        End If
                    Next
                Catch ex As Exception
                    Dim Somestring As String = ""
                End Try
            Next
            ' LinkLevels is filled only when links are included, and it is read only in those
            ' branches: a plan view's box falls back on the lowest and highest level.
            LinkLevels = GenTools.GetElementSetFromCategory(MyDoc, BuiltInCategory.OST_Levels)
        End If


        ' Active view with all elements: a view-scoped collector returns the host elements in that
        ' view, each paired with the active view.
        If RadioButtonAllInView.Checked And RadioButtonAllElements.Checked Then
            Dim Col As FilteredElementCollector = New FilteredElementCollector(MyDoc, MyDoc.ActiveView.Id)
            Dim ListOfCurElements As ICollection(Of Element) = Col.WhereElementIsNotElementType().ToElements()
            Dim CurView As DB.View = MyUIDoc.Document.ActiveView
            For Each curElem In ListOfCurElements
                Dim curElemViewPair As New ElementViewPair()

                curElemViewPair.Elem = curElem
                curElemViewPair.View = CurView
                curElemViewPair.MyDocTransform = MyDocTransform
                MyElementViewPairs.Add(curElemViewPair)
            Next
            If IncludeLinks Then
                ' The view box is computed once per view and reused for every linked element
                ' tested against it.
                myViewBoundingBox = GetBoundingBoxOfView(CurView, LinkLevels)
                For Each curOpenDoc As Autodesk.Revit.DB.Document In OpenDocs

                    Dim OpenDocCol As FilteredElementCollector = New FilteredElementCollector(curOpenDoc)
                    ' Only view-independent, non-type elements of the linked document are taken,
                    ' drawn from the whole linked model and narrowed by the box test below.
                    Dim OpenDocListOfCurElements As ICollection(Of Element) = OpenDocCol.WhereElementIsNotElementType().WhereElementIsViewIndependent().ToElements()
                    Dim curTransform As Autodesk.Revit.DB.Transform = Nothing
                    Dim curLinkInstance As Autodesk.Revit.DB.RevitLinkInstance = Nothing
                    ' The first instance whose name begins with the document title wins. If none
                    ' matches, curLinkInstance and curTransform stay Nothing, the element box is
                    ' used unmapped, and the tag is later made with a plain reference.
                    For Each curLink In ListOfLinkInstances
                        Try
                            Dim TestLinkInstance As Autodesk.Revit.DB.RevitLinkInstance = TryCast(curLink, Autodesk.Revit.DB.RevitLinkInstance)
                            If TestLinkInstance IsNot Nothing Then
                                If TestLinkInstance.Name.StartsWith(curOpenDoc.Title) Then
                                    curLinkInstance = TestLinkInstance
                                    curTransform = GetLinkTransform(curOpenDoc)
                                    Exit For
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                    For Each curElem In OpenDocListOfCurElements
                        Dim curElementViewPair As New ElementViewPair()

                        curElementViewPair.Elem = curElem
                        curElementViewPair.View = CurView
                        ' The linked element's box is moved into host coordinates so it can be
                        ' compared with the host view's box.
                        Dim curElemBoundingBoxInView As Autodesk.Revit.DB.BoundingBoxXYZ = BoundingBoxToHost(curElem.BoundingBox(CurView), curLinkInstance)
                        Dim IsOWithin As Boolean = False
                        If curElemBoundingBoxInView IsNot Nothing Then
                            ' Elements with no box, or a degenerate box whose Min equals Max, are
                            ' dropped.
                            If Not curElemBoundingBoxInView.Min.IsAlmostEqualTo(curElemBoundingBoxInView.Max) Then
                                ' Without a view box, every linked element with a real box is
                                ' kept, so no spatial narrowing takes place.
                                If myViewBoundingBox IsNot Nothing Then
                                    If BoundingBoxesOverlap(curElemBoundingBoxInView, myViewBoundingBox) Then
                                        IsOWithin = True
                                        curElementViewPair.MyDocTransform = curTransform
                                        curElementViewPair.LinkInstance = curLinkInstance
                                        MyElementViewPairs.Add(curElementViewPair)
                                    End If
                                Else
                                    IsOWithin = True
                                    curElementViewPair.MyDocTransform = curTransform
                                    curElementViewPair.LinkInstance = curLinkInstance
                                    MyElementViewPairs.Add(curElementViewPair)
                                End If
                            End If
                        Else
                            IsOWithin = False
                        End If
                    Next
                Next


            End If
        ElseIf RadioButtonSelectMultipleViews.Checked And RadioButtonAllElements.Checked Then

            ' Chosen views with all elements: the dialog lists the names of all non-template
            ' views, and the picks are matched back to views by name.
            Dim CategoryViewsList As New List(Of String)
            Dim viewCol As DB.FilteredElementCollector = New DB.FilteredElementCollector(MyDoc)
            Dim Filter As ElementCategoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_Views)
            Dim ListOfView As ICollection(Of Element) = viewCol.WherePasses(Filter).ToElements()
            For Each curViewElem In ListOfView
                If TypeOf curViewElem Is Autodesk.Revit.DB.View Then
                    Dim ChkView As Autodesk.Revit.DB.View = TryCast(curViewElem, Autodesk.Revit.DB.View)
                    If Not ChkView.IsTemplate Then
                        CategoryViewsList.Add(curViewElem.Name)
                    End If
                End If
            Next

            Dim TemplateSelector As New ViewTemplateSelectorForm

            TemplateSelector.ViewTemplateListBox.Items.Clear()
            TemplateSelector.ViewTemplateListBox.Items.AddRange(CategoryViewsList.ToArray())
            TemplateSelector.ShowDialog()
            If TemplateSelector.StatusCancel = True Then
                ' Cancelling the dialog leaves before any transaction is opened or any tag is
                ' made.
                Return
            End If
            Dim ListOfViewsToUse As New List(Of String)
            ListOfViewsToUse = TemplateSelector.FinalListOfSelectedValues
            For Each curViewName In ListOfViewsToUse
                Dim CurtmpView As Autodesk.Revit.DB.View = Nothing
                For Each tmpViewElem In ListOfView
                    If TypeOf tmpViewElem Is Autodesk.Revit.DB.View Then
                        Dim tmpView As Autodesk.Revit.DB.View = TryCast(tmpViewElem, Autodesk.Revit.DB.View)
                        If Not tmpView.IsTemplate Then
                            ' If two non-template views share a name, only the first in collector
                            ' order is used.
                            If curViewName = tmpView.Name Then
                                CurtmpView = tmpView
                                Exit For
                            End If
                        End If
                    End If
                Next
                If CurtmpView IsNot Nothing Then
                    Dim Col As FilteredElementCollector = New FilteredElementCollector(MyDoc, CurtmpView.Id)
                    Dim ListOfCurElements As ICollection(Of Element) = Col.WhereElementIsNotElementType().ToElements()
                    Dim CurView As DB.View = CurtmpView
                    For Each curElem In ListOfCurElements
                        Dim curElemViewPair As New ElementViewPair()

                        curElemViewPair.Elem = curElem
                        curElemViewPair.View = CurView
                        curElemViewPair.MyDocTransform = MyDocTransform
                        MyElementViewPairs.Add(curElemViewPair)
                    Next
                    ' Same link handling as the active-view branch, but the view box is recomputed
                    ' for each chosen view, so one linked element can yield one pair per view.
                    If IncludeLinks Then
                        myViewBoundingBox = GetBoundingBoxOfView(CurView, LinkLevels)
                        For Each curOpenDoc As Autodesk.Revit.DB.Document In OpenDocs
                            Dim OpenDocCol As FilteredElementCollector = New FilteredElementCollector(curOpenDoc)
                            Dim OpenDocListOfCurElements As ICollection(Of Element) = OpenDocCol.WhereElementIsNotElementType().WhereElementIsViewIndependent().ToElements()
                            Dim curTransform As Autodesk.Revit.DB.Transform = Nothing
                            Dim curLinkInstance As Autodesk.Revit.DB.RevitLinkInstance = Nothing
                            For Each curLink In ListOfLinkInstances
                                Try
                                    Dim TestLinkInstance As Autodesk.Revit.DB.RevitLinkInstance = TryCast(curLink, Autodesk.Revit.DB.RevitLinkInstance)
                                    If TestLinkInstance IsNot Nothing Then
                                        If TestLinkInstance.Name.StartsWith(curOpenDoc.Title) Then
                                            curLinkInstance = TestLinkInstance
                                            curTransform = GetLinkTransform(curOpenDoc)
                                            Exit For
                                        End If
                                    End If
                                Catch ex As Exception
                                End Try
                            Next
                            For Each curElem In OpenDocListOfCurElements
                                Dim curElementViewPair As New ElementViewPair()

                                curElementViewPair.Elem = curElem
                                curElementViewPair.View = CurView
                                Dim curElemBoundingBoxInView As Autodesk.Revit.DB.BoundingBoxXYZ = BoundingBoxToHost(curElem.BoundingBox(CurView), curLinkInstance)
                                Dim IsOWithin As Boolean = False
                                If curElemBoundingBoxInView IsNot Nothing Then
                                    If Not curElemBoundingBoxInView.Min.IsAlmostEqualTo(curElemBoundingBoxInView.Max) Then
                                        If myViewBoundingBox IsNot Nothing Then
                                            If BoundingBoxesOverlap(curElemBoundingBoxInView, myViewBoundingBox) Then
                                                IsOWithin = True
                                                curElementViewPair.MyDocTransform = curTransform
                                                curElementViewPair.LinkInstance = curLinkInstance
                                                MyElementViewPairs.Add(curElementViewPair)
                                            End If
                                        Else
                                            IsOWithin = True
                                            curElementViewPair.MyDocTransform = curTransform
                                            curElementViewPair.LinkInstance = curLinkInstance
                                            MyElementViewPairs.Add(curElementViewPair)
                                        End If
                                    End If
                                Else
                                    IsOWithin = False
                                End If
                            Next
                        Next


                    End If
                End If

            Next
            ' The count includes linked pairs and counts an element once for each view it was
            ' paired with.
            LabelNumElementsSelected.Text = MyElementViewPairs.Count.ToString + " Elements in Selection"
            LabelNumElementsSelected.Refresh()
        ElseIf RadioButtonSelectMultipleViews.Checked And RadioButtonCurrentSelection.Checked Then
            Dim CategoryViewsList As New List(Of String)
            Dim viewCol As DB.FilteredElementCollector = New DB.FilteredElementCollector(MyDoc)
            Dim Filter As ElementCategoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_Views)
            Dim ListOfView As ICollection(Of Element) = viewCol.WherePasses(Filter).ToElements()
            For Each curViewElem In ListOfView
                If TypeOf curViewElem Is Autodesk.Revit.DB.View Then
                    Dim ChkView As Autodesk.Revit.DB.View = TryCast(curViewElem, Autodesk.Revit.DB.View)
                    If Not ChkView.IsTemplate Then
                        CategoryViewsList.Add(curViewElem.Name)
                    End If
                End If
            Next
            Dim TemplateSelector As New ViewTemplateSelectorForm
            TemplateSelector.ViewTemplateListBox.Items.Clear()
            TemplateSelector.ViewTemplateListBox.Items.AddRange(CategoryViewsList.ToArray())
            TemplateSelector.ShowDialog()
            If TemplateSelector.StatusCancel = True Then
                Return
            End If
            Dim ListOfViewsToUse As New List(Of String)
            ListOfViewsToUse = TemplateSelector.FinalListOfSelectedValues
            For Each curViewName In ListOfViewsToUse
                Dim CurtmpView As Autodesk.Revit.DB.View = Nothing
                For Each tmpViewElem In ListOfView
                    If TypeOf tmpViewElem Is Autodesk.Revit.DB.View Then
                        Dim tmpView As Autodesk.Revit.DB.View = TryCast(tmpViewElem, Autodesk.Revit.DB.View)
                        If Not tmpView.IsTemplate Then
                            If curViewName = tmpView.Name Then
                                CurtmpView = tmpView
                                Exit For
                            End If
                        End If
                    End If
                Next
                If CurtmpView IsNot Nothing Then
                    Dim CurView As DB.View = CurtmpView
                    For Each curElemId In MyUIDoc.Selection.GetElementIds()
                        Dim curElem As Autodesk.Revit.DB.Element = MyDoc.GetElement(curElemId)
                        ' Selected ids whose element cannot be found are skipped.
                        If curElem IsNot Nothing Then
                            Dim curElemViewPair As New ElementViewPair()
                            curElemViewPair.Elem = curElem
                            curElemViewPair.View = CurView
                            curElemViewPair.MyDocTransform = MyDocTransform
                            MyElementViewPairs.Add(curElemViewPair)
                        End If
                    Next
                End If
            Next
            LabelNumElementsSelected.Text = MyElementViewPairs.Count.ToString + " Elements in Selection"
            LabelNumElementsSelected.Refresh()


        Else

            ' Every other radio combination lands here: the current selection paired with the
            ' active view.
            Dim CurView As DB.View = MyUIDoc.Document.ActiveView
            For Each curElemId In MyUIDoc.Selection.GetElementIds()
                Dim curElem As Autodesk.Revit.DB.Element = MyDoc.GetElement(curElemId)
                If curElem IsNot Nothing Then
                    Dim curElemViewPair As New ElementViewPair()
                    curElemViewPair.Elem = curElem
                    curElemViewPair.View = CurView
                    curElemViewPair.MyDocTransform = MyDocTransform
                    MyElementViewPairs.Add(curElemViewPair)
                End If
            Next
        End If
        ' A stored setting is used only when its preset is selected in the preset list and its
        ' description is checked in the tag list.
        Dim MyTagCreations As New List(Of TagCreationProperty)
        MyTagCreations.Clear()
        For Each curTagCreation In AllTagCreationProperties
            If ListBoxPresets.SelectedItems.Contains(curTagCreation.PresetName) Then
                If CheckedListBoxTags.CheckedItems.Contains(curTagCreation.TagPresetDescription) Then
                    ' The tag type id is resolved now and written back into the stored setting; if
                    ' it comes back Nothing, that setting is skipped for every pair.
                    curTagCreation.TypeID = GetTagIDFromLoadedTags(curTagCreation)
                    MyTagCreations.Add(curTagCreation)
                End If
            End If
        Next
        ' The pseudo-entry builds one extra setting straight from the current control values,
        ' mostly kept as text.
        If CheckedListBoxTags.CheckedItems.Contains("<Current Selected Settings>") Then
            Dim CurSelectedSettingsTag As New TagCreationProperty
            CurSelectedSettingsTag.Category = ComboBoxCategory.Text 'SelectedCategory==> Stored as Text
            CurSelectedSettingsTag.FamilyType = ComboBoxTagType.Text 'TagFamilyAndType ==> stored as Text
            CurSelectedSettingsTag.HasLeader = CheckBoxLeader.Checked '(LeaderCheckBox)
            If RadioButtonAttachedEnd.Checked Then
                CurSelectedSettingsTag.LeaderType = "Attached End"
            Else
                CurSelectedSettingsTag.LeaderType = "Free End"
            End If
            CurSelectedSettingsTag.OffsetFrom = ComboBoxOffsetFrom.Text
            CurSelectedSettingsTag.OffsetUnits = ComboBoxUnits.Text
            CurSelectedSettingsTag.OffsetX = TextBoxOffsetX.Text
            CurSelectedSettingsTag.OffsetXOperand = ComboBoxOffsetXOperation.Text
            CurSelectedSettingsTag.OffsetXParameter = TextBoxOffsetXParameter.Text
            CurSelectedSettingsTag.XFactor = TextBoxFactorX.Text
            CurSelectedSettingsTag.OffsetY = TextBoxOffsetY.Text
            CurSelectedSettingsTag.OffsetYOperand = ComboBoxOffsetYOperation.Text
            CurSelectedSettingsTag.OffsetYParameter = TextBoxOffsetYParameter.Text
            CurSelectedSettingsTag.Yfactor = TextBoxFactorY.Text
            CurSelectedSettingsTag.Orientation = ComboBoxOrientation.Text
            CurSelectedSettingsTag.RelativeToRotation = CheckBoxRelativeRotation.Checked
            CurSelectedSettingsTag.OnlyTagIf = CheckBoxOnlyTagIf.Checked
            CurSelectedSettingsTag.Param1 = TextBoxParam1.Text
            CurSelectedSettingsTag.Param1Operator = ComboBoxCompareOperator1.Text
            CurSelectedSettingsTag.CompareValue1 = TextBoxValueToCheck1.Text
            CurSelectedSettingsTag.Param2 = TextBoxParam2.Text
            CurSelectedSettingsTag.Param2Operator = ComboBoxCompareOperator2.Text
            CurSelectedSettingsTag.CompareValue2 = TextBoxValueToCheck2.Text
            CurSelectedSettingsTag.Rotation180DegreeLimit = CheckBox180degreeLimit.Checked
            CurSelectedSettingsTag.RotationSameSideLimit = CheckBoxSameSideLimit.Checked
            CurSelectedSettingsTag.ParametersAreDistanceType = CheckBoxParametersAreDistanceType.Checked
            CurSelectedSettingsTag.UseScaleFactor = CheckBoxScale.Checked
            CurSelectedSettingsTag.BaseScaleFactor = TextBoxBaseScale.Text
            CurSelectedSettingsTag.UseORforParams = RadioButtonOR.Checked
            CurSelectedSettingsTag.TypeID = GetTagIDFromLoadedTags(CurSelectedSettingsTag)
            CurSelectedSettingsTag.Param3 = TextBoxParam3.Text
            CurSelectedSettingsTag.Param3Operator = ComboBoxCompareOperator3.Text
            CurSelectedSettingsTag.CompareValue3 = TextBoxValueToCheck3.Text
            CurSelectedSettingsTag.Param4 = TextBoxParam4.Text
            CurSelectedSettingsTag.Param4Operator = ComboBoxCompareOperator4.Text
            CurSelectedSettingsTag.CompareValue4 = TextBoxValueToCheck4.Text
            MyTagCreations.Add(CurSelectedSettingsTag)
        End If

        ' One transaction groups every tag created in this run.
        Dim TagCreationTransaction = New DB.Transaction(MyDoc, "Element Tagger")
        Dim ListOfErrMsg As New List(Of String)
        ListOfErrMsg.Clear()
        ' Before the transaction starts, each distinct view among the pairs is made active once,
        ' in pair order, and then the original active view is restored.
        If RadioButtonSelectMultipleViews.Checked Then

            Dim UniqueListOfViewsToUse As New List(Of DB.View)
            Dim CurActiveView = MyUIDoc.Document.ActiveView
            For Each curElemIdViewPair In MyElementViewPairs
                If Not UniqueListOfViewsToUse.Contains(curElemIdViewPair.View) Then
                    UniqueListOfViewsToUse.Add(curElemIdViewPair.View)
                    MyUIDoc.ActiveView = curElemIdViewPair.View
                End If
            Next
            MyUIDoc.ActiveView = CurActiveView

        End If

        TagCreationTransaction.Start()
        ' Maximum equals the pair count, so Value reaches it on the last pair; with no pairs the
        ' loop does nothing and an empty transaction is committed.
        ProgressBar1.Maximum = MyElementViewPairs.Count
        ProgressBar1.Value = 0
        ProgressBar1.Visible = True
        CancelButton.Visible = True
        ' Resetting the flag here keeps an earlier cancel click from stopping this run.
        HasCancelled = False
        Me.Refresh()

        Dim CurCount As Integer = 0
        ListOfPurgedElements.Clear()

        For Each curElemViewPair In MyElementViewPairs
            CurCount = CurCount + 1
            ProgressBar1.Value = CurCount
            ' Every fifth pair the form repaints and pumps messages so a cancel click can set
            ' HasCancelled. With 12 pairs this happens at pairs 5 and 10, so a cancel may go
            ' unseen for up to five pairs.
            If CurCount Mod 5 = 0 Then
                ProgressBar1.Refresh()
                System.Windows.Forms.Application.DoEvents()
            End If

            ' The pair on which the cancel is seen is not tagged. The loop exits, and tags already
            ' created are still committed below.
            If HasCancelled Then
                MsgBox("User Cancelled.", MsgBoxStyle.OkOnly, "User Cancelled")
                HasCancelled = False
                ProgressBar1.Visible = False
                CancelButton.Visible = False
                ProgressBar1.Value = 0
                Me.Refresh()
                Exit For
            End If

            ' Each pair is tried against every setting, so one element can receive several tags in
            ' the same view.
            For Each curTagCreation In MyTagCreations
                Dim currTagID As DB.ElementId = curTagCreation.TypeID
                If currTagID IsNot Nothing Then
                    ' The conditions and the placement point come from helpers. A Nothing point
                    ' skips only this setting, and the next setting for the same pair is tried.
                    If CheckIfElementShouldBeTagged(curElemViewPair, curTagCreation, currTagID) Then
                        Dim TagPoint As DB.XYZ = GetPointForTagInsertion(curElemViewPair, curTagCreation)
                        If TagPoint Is Nothing Then
                            Continue For
                        End If
                        Dim CurTagOrientation As TagOrientation
                        ' Any text other than "Vertical", including an empty one, gives a
                        ' horizontal tag.
                        If curTagCreation.Orientation = "Vertical" Then
                            CurTagOrientation = DB.TagOrientation.Vertical
                        Else
                            CurTagOrientation = DB.TagOrientation.Horizontal
                        End If
                        Dim ObjectTag As DB.IndependentTag = Nothing
                        Dim TempError As String = "0"
                        Try
                            Dim TempTagType As Element = MyDoc.GetElement(currTagID)
                            ' For linked pairs the reference is converted through the link
                            ' instance so the tag in the host view can point into the linked
                            ' model.
                            Dim CurElemRef As Autodesk.Revit.DB.Reference = New Autodesk.Revit.DB.Reference(curElemViewPair.Elem)
                            If curElemViewPair.LinkInstance IsNot Nothing Then
                                CurElemRef = CurElemRef.CreateLinkReference(curElemViewPair.LinkInstance)
                            End If
                            ' The tag is first created by category without a leader; the requested
                            ' type and leader settings are applied afterwards.
                            ObjectTag = DB.IndependentTag.Create(MyDoc, curElemViewPair.View.Id, CurElemRef, False, DB.TagMode.TM_ADDBY_CATEGORY, CurTagOrientation, TagPoint)
                            TempError = "1"
                            ' If the chosen type cannot apply to this tag, the new tag is deleted
                            ' and the next setting is tried.
                            If ObjectTag.IsValidType(currTagID) Then
                                ObjectTag.ChangeTypeId(currTagID)
                            Else
                                MyDoc.Delete(ObjectTag.Id)
                                Continue For
                            End If
                            TempError = "2"
                            ObjectTag.HasLeader = curTagCreation.HasLeader
                            TempError = "3"
                            ' The end condition is set only when a leader is on: "Attached End"
                            ' maps to attached, and any other text maps to free.
                            If curTagCreation.HasLeader Then
                                If curTagCreation.LeaderType = "Attached End" Then
                                    ObjectTag.LeaderEndCondition = LeaderEndCondition.Attached
                                Else
                                    ObjectTag.LeaderEndCondition = LeaderEndCondition.Free
                                End If
                            End If
                        Catch ex As Exception
                            If Not ListOfErrMsg.Contains(ex.Message) Then
                                ListOfErrMsg.Add(ex.Message)
                            End If
                        End Try


                    End If
                End If
            Next

        Next
        CancelButton.Visible = False
        ProgressBar1.Visible = False
        ProgressBar1.Value = 0
        ' The commit runs after the loop whether it finished or was cancelled.
        TagCreationTransaction.Commit()
        ' The distinct messages are shown together, one per line.
        If ListOfErrMsg.Count > 0 Then
            Dim MyErrString As String
            For Each ErrString In ListOfErrMsg
                MyErrString = MyErrString + ErrString + vbCrLf
            Next

            MsgBox("One or more elements generated the following error(s)" + vbCrLf + vbCrLf + MyErrString, MsgBoxStyle.OkOnly, "Tag Creation Errors")
        End If

        ' The completion notice is modeless, so it does not block further work in the host window.
        Dim mymsg2 As New ModelessMessage("Finished Creating Tags." + vbCrLf + vbCrLf + "Note: This message can be ignored and will automatically close.", "Finished Creating Tags", 0.75, 3)
        mymsg2.StartPosition = FormStartPosition.Manual
        Try
            ' The notice is placed at the bottom-right corner of the working area of the screen
            ' that holds it; if positioning throws, the notice is still shown.
            Dim DisplayRec As System.Drawing.Rectangle = Screen.GetWorkingArea(mymsg2)
            mymsg2.Location = New System.Drawing.Point(DisplayRec.Right - mymsg2.Size.Width, DisplayRec.Bottom - mymsg2.Size.Height)
        Catch ex As Exception
            Dim sws As String = ex.Message
        End Try

        mymsg2.Show()

    End Sub

    ''' <summary>
    ''' Returns a linked element's box in host coordinates as an axis-aligned box. The input is
    ''' returned unchanged when there is no box or no link instance, which is how unmatched links
    ''' fall through.
    ''' </summary>
    Private Function BoundingBoxToHost(ByVal box As Autodesk.Revit.DB.BoundingBoxXYZ, ByVal linkInstance As Autodesk.Revit.DB.RevitLinkInstance) As Autodesk.Revit.DB.BoundingBoxXYZ
        If box Is Nothing OrElse linkInstance Is Nothing Then
            Return box
        End If
        ' The box's own transform is applied first and the link's total transform second, since
        ' Multiply composes right to left.
        Dim trf As Autodesk.Revit.DB.Transform = linkInstance.GetTotalTransform().Multiply(box.Transform)
        Dim minX As Double = Double.MaxValue, minY As Double = Double.MaxValue, minZ As Double = Double.MaxValue
        Dim maxX As Double = Double.MinValue, maxY As Double = Double.MinValue, maxZ As Double = Double.MinValue
        ' All eight corners are mapped because a rotated box is not bounded by its mapped Min and
        ' Max alone. With a 90° turn about Z and no offset, a box from (0,0,0) to (1,2,3) becomes
        ' (-2,0,0) to (0,1,3). A plain shift of (10,0,0) instead gives (10,0,0) to (11,2,3).
        For Each x As Double In {box.Min.X, box.Max.X}
            For Each y As Double In {box.Min.Y, box.Max.Y}
                For Each z As Double In {box.Min.Z, box.Max.Z}
                    Dim p As Autodesk.Revit.DB.XYZ = trf.OfPoint(New Autodesk.Revit.DB.XYZ(x, y, z))
                    minX = Math.Min(minX, p.X) : minY = Math.Min(minY, p.Y) : minZ = Math.Min(minZ, p.Z)
                    maxX = Math.Max(maxX, p.X) : maxY = Math.Max(maxY, p.Y) : maxZ = Math.Max(maxZ, p.Z)
                Next
            Next
        Next
        ' The result keeps the default identity transform, so its Min and Max read directly in
        ' host coordinates for the overlap test.
        Dim result As New Autodesk.Revit.DB.BoundingBoxXYZ()
        result.Min = New Autodesk.Revit.DB.XYZ(minX, minY, minZ)
        result.Max = New Autodesk.Revit.DB.XYZ(maxX, maxY, maxZ)
        Return result
    End Function


End Class
