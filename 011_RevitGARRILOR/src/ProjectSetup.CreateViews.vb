' Builds Revit plan and drafting views in bulk from the rows of ViewsToCreateDataGrid, all inside
' one transaction on MyDoc that CreateViewsFromLists opens and closes. Each grid row is first
' copied into a ViewInfoToCreate list. Each entry is then matched to a level and a ViewFamilyType,
' created, named, given up to four view templates through ApplyViewTemplateToView, and has its
' Sub-Discipline and Underlay parameters set. It is optionally placed on the sheet whose number
' matches, measured from the sheet's right and bottom edges plus user offsets. The names of failed
' entries are collected and reported together at the end, and Button9 runs the whole sequence
' before refreshing the project view lists.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.IO
Imports System.Windows.Forms
Imports System.Drawing
Imports Autodesk.Revit.UI.Events
Imports System.Collections.Generic
Imports System
Imports System.Linq
Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

    Private Sub CreateViewsFromLists()
        'This will create a new view from the parameters specified in the defined struct, and if the check box is selected, it will place it onto the desired sheet

        Dim ViewTransaction As New Transaction(MyDoc, "Create Views")
        ' Every creation, deletion and parameter change below belongs to this one transaction. A
        ' missing level rolls it back, which discards all views made in this run, and every other
        ' path reaches the Commit at the end of the method.
        ViewTransaction.Start()

        ' The list is rebuilt on every run, so entries from an earlier click never carry over.
        NewViewsToCreate = New List(Of ViewInfoToCreate)

        Try
            'Extract data from spreadsheet first
            For ViewListRows = 0 To ViewsToCreateDataGrid.Rows.Count - 2
                ' Stopping at Rows.Count - 2 leaves out the last grid row, which is the blank
                ' new-row entry when the grid lets users add rows. A row whose cells cannot be
                ' copied shows its error and is left out of the list, and the remaining rows still
                ' go ahead.
                Try
                    Dim CurrentView As ViewInfoToCreate

                    'Separate out data into our struct
                    CurrentView.Name = ViewsToCreateDataGrid.Rows(ViewListRows).Cells(0).Value
                    CurrentView.LevelName = ViewsToCreateDataGrid.Rows(ViewListRows).Cells(1).Value
                    CurrentView.SubDisciplineOverride = ViewsToCreateDataGrid.Rows(ViewListRows).Cells(2).Value
                    CurrentView.ViewTemplateName1 = ViewsToCreateDataGrid.Rows(ViewListRows).Cells(3).Value
                    CurrentView.ViewTemplateName2 = ViewsToCreateDataGrid.Rows(ViewListRows).Cells(4).Value
                    CurrentView.ViewTemplateName3 = ViewsToCreateDataGrid.Rows(ViewListRows).Cells(5).Value
                    CurrentView.ViewTemplateName4 = ViewsToCreateDataGrid.Rows(ViewListRows).Cells(6).Value
                    CurrentView.ViewType = ViewsToCreateDataGrid.Rows(ViewListRows).Cells(7).Value
                    CurrentView.PlaceOnSheetNum = ViewsToCreateDataGrid.Rows(ViewListRows).Cells(8).Value

                    NewViewsToCreate.Add(CurrentView)
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            Next


            Dim ViewSelected As Integer

            Dim InvalidView As Boolean = False

            Dim StringToShow As String = ""
            ProgressBarBottom.Value = 0
            ProgressBottomLabel.Text = "Creating Views ..."
            ' The bar's maximum equals the number of entries. Each entry normally advances it by
            ' one, through the normal path or through a naming-failure Continue For.
            ProgressBarBottom.Maximum = NewViewsToCreate.Count
            ProgressBottomLabel.Visible = True
            ProgressBarBottom.Visible = True
            ProgressBottomLabel.Refresh()
            ProgressBarBottom.Refresh()

            For ViewSelected = 0 To NewViewsToCreate.Count - 1
                'Create our new view from the data

                Try

                    'Set up the relevant level info
                    Dim TargetViewName As String = NewViewsToCreate(ViewSelected).Name

                    Dim TargetLevelName As String = NewViewsToCreate(ViewSelected).LevelName

                    Dim TargetViewTemplate1 As String = NewViewsToCreate(ViewSelected).ViewTemplateName1
                    Dim TargetViewTemplate2 As String = NewViewsToCreate(ViewSelected).ViewTemplateName2
                    Dim TargetViewTemplate3 As String = NewViewsToCreate(ViewSelected).ViewTemplateName3
                    Dim TargetViewTemplate4 As String = NewViewsToCreate(ViewSelected).ViewTemplateName4
                    Dim TargetSubDiscipline As String = NewViewsToCreate(ViewSelected).SubDisciplineOverride
                    Dim TargetSheetNum As String = NewViewsToCreate(ViewSelected).PlaceOnSheetNum

                    Dim TargetLevel As Level = Nothing

                    Dim AllLevels As FilteredElementCollector = New FilteredElementCollector(MyDoc)
                    Dim LevelCollector = New FilteredElementCollector(MyDoc)
                    Dim LevelFilter As ElementCategoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_Levels)
                    Dim LevelList As ICollection(Of Element) = LevelCollector.WherePasses(LevelFilter).ToElements()

                    ' Level names are compared case-insensitively, and the first match wins. For
                    ' example, "level 1" in the grid finds a level named "Level 1".
                    For Each e In LevelList
                        Dim CurrentLevel = TryCast(e, Level)
                        If CurrentLevel IsNot Nothing Then
                            If UCase(CurrentLevel.Name) = UCase(TargetLevelName) Then
                                TargetLevel = CurrentLevel
                                Exit For
                            End If
                        End If
                    Next

                    ' Drafting views need no level, so only non-drafting entries with an unknown
                    ' level abort the run. The abort rolls back everything made so far and resets
                    ' the progress UI before leaving.
                    If TargetLevel Is Nothing And NewViewsToCreate(ViewSelected).ViewType <> "Drafting" Then
                        MsgBox("You have some views that are scheduled to be created on a level called '" & TargetLevelName & "'.  This level name cannot be found in your current project.  Check that your View List levels match existing level names and run the tool again.")
                        ViewTransaction.RollBack()
                        ProgressBottomLabel.Text = "Idle..."
                        ProgressBarBottom.Value = 0
                        ProgressBottomLabel.Visible = False
                        ProgressBarBottom.Visible = False
                        Exit Sub
                    End If

                    'Set up our view type
                    Dim viewCollector As New FilteredElementCollector(MyDoc)
                    Dim ViewTypeCollection As ICollection(Of Element) = viewCollector.OfClass(GetType(ViewFamilyType)).ToElements()

                    Dim ViewTypeToCreate As ViewFamilyType = Nothing
                    ' The first ViewFamilyType whose family fits the requested type is used.
                    ' "Ceiling", "Area", "Structural" and "Drafting" each select their own family,
                    ' and any other text, including an empty string, falls through to a floor plan
                    ' type. If the model has no matching type, ViewTypeToCreate stays Nothing and
                    ' the .Id access below throws into the catch that lists this entry as failed.
                    For Each v As Element In ViewTypeCollection
                        Dim currentviewtype As ViewFamilyType = TryCast(v, ViewFamilyType)
                        If currentviewtype IsNot Nothing Then
                            If currentviewtype.ViewFamily = ViewFamily.CeilingPlan And NewViewsToCreate(ViewSelected).ViewType = "Ceiling" Then
                                ViewTypeToCreate = currentviewtype
                                Exit For
                            End If
                            If currentviewtype.ViewFamily = ViewFamily.Drafting And NewViewsToCreate(ViewSelected).ViewType = "Drafting" Then
                                ViewTypeToCreate = currentviewtype
                                Exit For
                            End If
                            If currentviewtype.ViewFamily = ViewFamily.AreaPlan And NewViewsToCreate(ViewSelected).ViewType = "Area" Then
                                ViewTypeToCreate = currentviewtype
                                Exit For
                            End If
                            If currentviewtype.ViewFamily = ViewFamily.StructuralPlan And NewViewsToCreate(ViewSelected).ViewType = "Structural" Then
                                ViewTypeToCreate = currentviewtype
                                Exit For
                            End If
                            If currentviewtype.ViewFamily = ViewFamily.FloorPlan And
                                NewViewsToCreate(ViewSelected).ViewType <> "Drafting" _
                                    And NewViewsToCreate(ViewSelected).ViewType <> "Ceiling" _
                                        And NewViewsToCreate(ViewSelected).ViewType <> "Area" _
                                            And NewViewsToCreate(ViewSelected).ViewType <> "Structural" Then
                                ViewTypeToCreate = currentviewtype
                                Exit For
                            End If
                        End If
                    Next

                    'Create our view
                    Dim NewView As Autodesk.Revit.DB.View
                    ' Any error from creation, templates or sheet placement lands in the catch
                    ' near the end of this block. That catch records the entry name and still
                    ' advances the progress bar.
                    Try
                        If NewViewsToCreate(ViewSelected).ViewType = "Drafting" Then
                            NewView = Autodesk.Revit.DB.ViewDrafting.Create(MyDoc, ViewTypeToCreate.Id)
                            ' Setting a name that Revit rejects, such as one already used by
                            ' another view, throws. The new view is then deleted so no unnamed
                            ' leftover remains, the entry is recorded as failed, and the loop
                            ' moves on.
                            Try
                                NewView.Name = TargetViewName
                            Catch ex As Exception
                                MyDoc.Delete(NewView.Id)
                                InvalidView = True
                                StringToShow = StringToShow & vbCrLf & NewViewsToCreate(ViewSelected).Name
                                ProgressBarBottom.Value = ProgressBarBottom.Value + 1
                                ProgressBarBottom.Refresh()
                                Continue For
                            End Try
                        Else
                            NewView = Autodesk.Revit.DB.ViewPlan.Create(MyDoc, ViewTypeToCreate.Id, TargetLevel.Id)
                            Try
                                NewView.Name = TargetViewName
                            Catch ex As Exception
                                MyDoc.Delete(NewView.Id)
                                InvalidView = True
                                StringToShow = StringToShow & vbCrLf & NewViewsToCreate(ViewSelected).Name
                                ProgressBarBottom.Value = ProgressBarBottom.Value + 1
                                ProgressBarBottom.Refresh()
                                Continue For
                            End Try


                        End If

                        Dim IsSketchPlane As Boolean = False
                        ' The sketch-plane display flag lives on the view's type, not the view.
                        ' When it is on and writable, it is switched off on the type. The view
                        ' just made is deleted and rebuilt so that the rebuilt view starts with
                        ' the flag off, and IsSketchPlane remembers to turn the type's flag back
                        ' on afterwards.
                        Dim SketchPlaneParameter As Parameter = MyDoc.GetElement((NewView.GetTypeId)).Parameter(BuiltInParameter.SHOW_SKETCH_PLANE)
                        If SketchPlaneParameter IsNot Nothing Then
                            If SketchPlaneParameter.AsInteger = 1 Then
                                If SketchPlaneParameter.IsReadOnly = False Then
                                    IsSketchPlane = True
                                    SketchPlaneParameter.Set(0)
                                    MyDoc.Delete(NewView.Id)
                                    If NewViewsToCreate(ViewSelected).ViewType = "Drafting" Then
                                        NewView = Autodesk.Revit.DB.ViewDrafting.Create(MyDoc, ViewTypeToCreate.Id)
                                        Try
                                            NewView.Name = TargetViewName
                                        Catch ex As Exception
                                            MyDoc.Delete(NewView.Id)
                                            InvalidView = True
                                            StringToShow = StringToShow & vbCrLf & NewViewsToCreate(ViewSelected).Name
                                            ProgressBarBottom.Value = ProgressBarBottom.Value + 1
                                            ProgressBarBottom.Refresh()
                                            Continue For
                                        End Try
                                    Else
                                        NewView = Autodesk.Revit.DB.ViewPlan.Create(MyDoc, ViewTypeToCreate.Id, TargetLevel.Id)
                                        Try
                                            NewView.Name = TargetViewName
                                        Catch ex As Exception
                                            MyDoc.Delete(NewView.Id)
                                            InvalidView = True
                                            StringToShow = StringToShow & vbCrLf & NewViewsToCreate(ViewSelected).Name
                                            ProgressBarBottom.Value = ProgressBarBottom.Value + 1
                                            ProgressBarBottom.Refresh()
                                            Continue For
                                        End Try
                                    End If
                                End If
                            End If
                        End If

                        ' Only the first template column can lock the view to its template, and
                        ' only when LockViewTemplateCheckBox is ticked. Columns two to four copy
                        ' template settings once, in column order, so a later template's values
                        ' overwrite an earlier one's where both set the same setting.
                        If TargetViewTemplate1 <> "" Then
                            If LockViewTemplateCheckBox.Checked = True Then
                                ApplyViewTemplateToView(NewView, TargetViewTemplate1, True)
                            Else
                                ApplyViewTemplateToView(NewView, TargetViewTemplate1, False)
                            End If
                        End If

                        If TargetViewTemplate2 <> "" Then
                            ApplyViewTemplateToView(NewView, TargetViewTemplate2, False)
                        End If

                        If TargetViewTemplate3 <> "" Then
                            ApplyViewTemplateToView(NewView, TargetViewTemplate3, False)
                        End If

                        If TargetViewTemplate4 <> "" Then
                            'Need to split up by comma, because the eligibility string could contain more than one view template.
                            Dim SplitUpTemplates() As String
                            Dim delimStr As String = ","
                            Dim delimiter As Char() = delimStr.ToCharArray()
                            ' For example, "Tmpl A, ,Tmpl B" splits into three pieces. Trimming
                            ' reduces the middle piece to an empty string, which is skipped, so
                            ' two templates are applied.
                            SplitUpTemplates = TargetViewTemplate4.Split(delimiter)
                            For Each s In SplitUpTemplates
                                Dim CleanString As String = Trim(s)
                                If CleanString <> "" Then
                                    ApplyViewTemplateToView(NewView, CleanString, False)
                                End If

                            Next
                        End If

                        'Update any parameters
                        For Each p As Parameter In NewView.Parameters
                            ' Parameters are matched by display name. A Sub-Discipline value the
                            ' view cannot take is silently ignored, and an empty grid cell leaves
                            ' the parameter untouched.
                            If p.Definition.Name = "Sub-Discipline" Then
                                Try
                                    If TargetSubDiscipline <> "" Then
                                        p.Set(TargetSubDiscipline)
                                    End If
                                Catch ex As Exception

                                End Try
                            End If
                            If p.Definition.Name = "Underlay" Then
                                ' ElementId(-1) is Revit's invalid id, so this clears the underlay
                                ' level. Views without a settable Underlay parameter fall into the
                                ' empty catch.
                                Dim NewBottomLevel As New ElementId(-1)
                                Try
                                    p.Set(NewBottomLevel)
                                Catch ex As Exception

                                End Try
                            End If
                        Next
                        ' The type's sketch-plane flag is restored only after the view has been
                        ' created and set up with the flag off.
                        If IsSketchPlane Then
                            SketchPlaneParameter.Set(1)
                        End If

                        If PlaceViewOnSheetCheckBox.Checked = True Then
                            ' Check and see if the new view should be on a certain sheet already, if so, place it
                            Dim SheetCollector = New FilteredElementCollector(MyDoc)
                            Dim SheetFilter As ElementCategoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_Sheets)
                            ' The inverted class filter drops ElementType elements, so only sheet
                            ' instances remain. Sheet numbers are compared case-insensitively, and
                            ' only the first matching sheet is used because of the Exit For below.
                            ' If no sheet number matches, the view is still created but left
                            ' unplaced.
                            Dim CollectorTypeFilter As ElementClassFilter = New ElementClassFilter(GetType(ElementType), True)
                            Dim LogicAndFilter As LogicalAndFilter = New LogicalAndFilter(SheetFilter, CollectorTypeFilter)
                            Dim AvailSheets As ICollection(Of Element) = SheetCollector.WherePasses(LogicAndFilter).ToElements()

                            For Each s In AvailSheets
                                Dim TargetSheet = TryCast(s, ViewSheet)
                                If TargetSheet IsNot Nothing Then
                                    If UCase(TargetSheet.SheetNumber) = UCase(TargetSheetNum) Then
                                        If UseTitleOnSheetCheckBox.Checked = True Then
                                            Try
                                                ' VIEW_DESCRIPTION is the view's title-on-sheet
                                                ' value, and here it takes the sheet's name. A
                                                ' failure only shows a message and placement
                                                ' continues.
                                                NewView.Parameter(BuiltInParameter.VIEW_DESCRIPTION).Set(TargetSheet.Name)
                                            Catch ex As Exception
                                                MsgBox("Couldn't set title on sheet")
                                            End Try

                                        End If

                                        'Actually place our view
                                        Dim VP As Viewport = Nothing
                                        Dim ViewPlacePoint As XYZ = New XYZ(0, 0, 0)

                                        ' The viewport is dropped at the sheet origin first and
                                        ' then moved by a computed offset. Viewport.Create throws
                                        ' if Revit cannot place the view, which sends this entry
                                        ' to the failure list.
                                        VP = Viewport.Create(MyDoc, TargetSheet.Id, NewView.Id, ViewPlacePoint)

                                        Dim maxX As Double, maxY As Double
                                        Dim minX As Double, minY As Double
                                        maxX = TargetSheet.Outline.Max.U
                                        maxY = TargetSheet.Outline.Min.V
                                        minX = TargetSheet.Outline.Min.U
                                        minY = TargetSheet.Outline.Min.V

                                        'Delete any elements in sheet
                                        Dim TempTransaction As SubTransaction = New SubTransaction(MyDoc)
                                        ' Inside the sub-transaction, every viewport on the sheet,
                                        ' including the one just created, is deleted and the sheet
                                        ' outline bounds are read again. The rollback then
                                        ' restores all those viewports, so only the re-read bounds
                                        ' survive.
                                        If TempTransaction.Start = TransactionStatus.Started Then
                                            For Each ViewportId In TargetSheet.GetAllViewports
                                                MyDoc.Delete(ViewportId)
                                            Next
                                            minX = TargetSheet.Outline.Min.U
                                            minY = TargetSheet.Outline.Min.V
                                            maxX = TargetSheet.Outline.Max.U
                                            maxY = TargetSheet.Outline.Min.V
                                            TempTransaction.RollBack()

                                        End If


                                        If Not VP Is Nothing Then

                                            ' The viewport's box outline in sheet coordinates
                                            ' gives its current centre and size, which the move
                                            ' below uses.
                                            Dim SheetCenterTemp As XYZ = (VP.GetBoxOutline().MaximumPoint + VP.GetBoxOutline().MinimumPoint) / 2

                                            ' Get Viewport current size.
                                            Dim Widthw As Double = VP.GetBoxOutline().MaximumPoint.X - VP.GetBoxOutline().MinimumPoint.X
                                            Dim Height As Double = VP.GetBoxOutline().MaximumPoint.Y - VP.GetBoxOutline().MinimumPoint.Y

                                            Dim XOffsetinFeet As Double = 0.0
                                            Dim YOffsetInFeet As Double = 0.0
                                            Dim ConversionFactor As Double

                                            Try

                                                ' Offsets typed in "mm" are converted to feet with
                                                ' 0.00328084 per unit, and any other unit choice
                                                ' uses 1/12 foot per unit. If either text box does
                                                ' not parse, CDbl throws before the Y offset is
                                                ' read, so both offsets stay 0.
                                                If UnitsComboBox.Text = "mm" Then
                                                    ConversionFactor = 0.00328084
                                                Else
                                                    ConversionFactor = 0.0833333
                                                End If
                                                XOffsetinFeet = CDbl(XOffsetTextBox.Text) * ConversionFactor
                                                YOffsetInFeet = CDbl(YOffsetTextBox.Text) * ConversionFactor
                                            Catch ex As Exception

                                            End Try

                                            ' MoveElement treats newLoc as a translation, so these
                                            ' lines compute how far to shift, not where to end up.
                                            ' Take maxX 2.75, centre X 0, width 0.5 and an X
                                            ' offset of 12 non-mm units (1 ft): newX = 2.75 - 0 -
                                            ' 0.25 - 1 = 1.5, which puts the right edge 1 ft
                                            ' inside the sheet's right edge. Likewise minY 0,
                                            ' centre Y 0, height 0.4 and a 1 ft Y offset give newY
                                            ' = 0.2 + 1 = 1.2, which lifts the bottom edge to 1 ft
                                            ' above minY.
                                            Dim newX As Double = maxX - SheetCenterTemp.X - Widthw / 2 - XOffsetinFeet
                                            Dim newY As Double = minY - SheetCenterTemp.Y + Height / 2 + YOffsetInFeet

                                            Dim newLoc As XYZ = New XYZ(newX, newY, 0)


                                            ElementTransformUtils.MoveElement(MyDoc, VP.Id, newLoc)
                                        End If

                                        Exit For
                                    End If
                                End If
                            Next

                        End If
                    Catch ex As Exception
                        InvalidView = True
                        StringToShow = StringToShow & vbCrLf & NewViewsToCreate(ViewSelected).Name
                    End Try

                    ProgressBarBottom.Value = ProgressBarBottom.Value + 1
                    ProgressBarBottom.Refresh()
                Catch ex As Exception
                    ' Errors that occur before the inner try, such as a failed level lookup, are
                    ' recorded here without advancing the progress bar.
                    InvalidView = True
                    StringToShow = StringToShow & vbCrLf & NewViewsToCreate(ViewSelected).Name
                End Try

            Next

            ' The failure list holds one name per line, in processing order. The completion
            ' message appears whether or not any entry failed.
            If InvalidView = True Then
                MsgBox("The following views were not created because they either already exist, the level name was incorrect, an area plan was attempted without area plan settings existing in the model, or not enough information was supplied: " & vbCrLf & StringToShow, MsgBoxStyle.OkOnly, "View Creation")
            End If
            MsgBox("Done creating new views.", MsgBoxStyle.OkOnly, "View Creation")
        Catch ex As Exception
            ' An unexpected error ends processing early, but the progress UI is still reset and
            ' the changes made so far are still committed below.
            MsgBox(ex.Message)
        End Try

        ProgressBottomLabel.Text = "Idle..."
        ProgressBarBottom.Value = 0
        ProgressBottomLabel.Visible = False
        ProgressBarBottom.Visible = False

        ViewTransaction.Commit()

    End Sub

    ''' <summary>
    ''' Scans every element in the views category and keeps the last template whose name matches
    ''' TemplateName exactly, including case. When no template matches, the view is left unchanged.
    ''' With LockToView, the view is bound to the template through ViewTemplateId, so the template
    ''' keeps governing it; without it, the template's settings are copied onto the view once
    ''' through ApplyViewTemplateParameters.
    ''' </summary>
    Private Sub ApplyViewTemplateToView(ByVal CurrentViewToProcess As Autodesk.Revit.DB.View, TemplateName As String, LockToView As Boolean)
        Dim TargetTemplate As Autodesk.Revit.DB.View = Nothing
        Dim AllViews As FilteredElementCollector = New FilteredElementCollector(MyDoc)
        Dim TemplateCollector = New FilteredElementCollector(MyDoc)
        Dim TypeFilter = New ElementCategoryFilter(BuiltInCategory.OST_Views)
        Dim TemplateList As ICollection(Of Element) = TemplateCollector.WherePasses(TypeFilter).ToElements()
        For Each t In TemplateList
            Dim CurrentTemplate = TryCast(t, Autodesk.Revit.DB.View)
            If CurrentTemplate IsNot Nothing Then
                If CurrentTemplate.IsTemplate = True Then
                    If CurrentTemplate.Name = TemplateName Then
                        TargetTemplate = CurrentTemplate
                    End If
                End If
            End If
        Next

        If TargetTemplate IsNot Nothing Then
            If LockToView = True Then
                CurrentViewToProcess.ViewTemplateId = TargetTemplate.Id
            Else
                CurrentViewToProcess.ApplyViewTemplateParameters(TargetTemplate)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Views are created before the project view lists are refreshed, so the refreshed lists
    ''' include the new views. The refresh is passed the current state of
    ''' ManageViewportLocationsCheckBox.
    ''' </summary>
    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        CreateViewsFromLists()
        RefreshProjectViewsLists(ManageViewportLocationsCheckBox.Checked)

    End Sub

    Private Sub PlaceViewOnSheetCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles PlaceViewOnSheetCheckBox.CheckedChanged
        ' The title-on-sheet option only matters when views are placed on sheets, so its check box
        ' is enabled only while PlaceViewOnSheetCheckBox is ticked.
        UseTitleOnSheetCheckBox.Enabled = PlaceViewOnSheetCheckBox.Checked
    End Sub
End Class
