' Collects the revision clouds visible in a view, keeping those that match a chosen revision, and
' renders them as an HTML table in a ReportViewer dialog. It also recomputes viewport positions
' when the origin radio buttons change, toggles the layout panel, and declares plain data
' structures. AddToGlobalRevisionListFromView appends one RevisionToReport per matching cloud to
' GlobalListOfRevisionToReport. DisplayRevisionReport reads that shared list later, sorts it and
' shows it, so the list has to be filled before the report is opened. None of the code here clears
' the list. The nine origin radio handlers ignore events until DoneInitializing is set, and only
' the newly checked button triggers a recalculation. MyCopyHandler settles duplicate type names
' during copies by keeping the destination's types.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Events

Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Pairs a source document with the views chosen from it, so both travel together as one value.
    ''' </summary>
    Public Structure DocumentWithViewsToCopy
        Public DocumentToCopyFrom As Document
        Public MyListOfViews As List(Of View)
    End Structure

    ''' <summary>
    ''' Pairs a level's name with its ID, which is held as text rather than as an ElementId.
    ''' </summary>
    Public Structure LevelMap
        Public Property LevelName As String
        Public Property LevelID As String
    End Structure


    ''' <summary>
    ''' Builds the whole report as one string through repeated concatenation: an outer table holds a
    ''' title row, a count row, and a row that nests the data table. Each data row emits thirteen
    ''' cells in the same order as the header row, so a new column needs a header cell and a data
    ''' cell added at matching positions.
    ''' </summary>
    Private Sub DisplayRevisionReport()
        ' PathName is empty for a document that has never been saved, which leaves the subtitle
        ' line blank.
        Dim FileName As String = MyDoc.PathName

        ' Every header and data cell reads this one percentage, so changing it resizes all
        ' thirteen columns together.
        Dim columnwidth As String = "8"

        Dim ReportHtml As String = "<HTML>"
        ReportHtml &= "<head><meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8""><style type=""text/css"">BODY { border-style:none;} .RoundedShadow{border-radius: 14px;" & "box-shadow: 4px 4px 10px #888888;}" & ".SquareShadow{box-shadow: 4px 4px 10px #888888;} </style>"

        ReportHtml &= "<TITLE>RF Revision Report</TITLE></head><BODY bgcolor=""#ffffff"">"
        ReportHtml &= "<div align=""center""><table style=""width: 100%; vertical-align: CENTER; border-collapse: collapse; "" bgcolor=""#ffffff"" style=""text-align: Left; width: 100%;"" border=""0"" cellpadding=""3"" cellspacing=""0"">"
        ReportHtml &= "<tbody>"
        ReportHtml &= "<tr>"
        ReportHtml &= "<td style=""width: 100%; vertical-align: CENTER;"">"
        ' The title shows a red R and a blue F in italics, with the document path in a smaller
        ' span beneath it.
        ReportHtml &= "<h1 align=""center"" style=""font-family:Arial;font-size:11pt;font-weight:normal""><b><i><span style=""color:red;"">R</span><span " & "style=""color:blue;"">F</span></i> Revision " & "Report</b><BR><span style="" font-size:8pt; "">" & FileName & "</h1>"
        ReportHtml &= "</td>"
        ReportHtml &= "</tr>"

        ReportHtml &= "<tr>"
        ReportHtml &= "<td style=""width: 100%; vertical-align: CENTER;"">"
        ' The count is the number of entries in the shared list at this moment, which equals the
        ' number of data rows written below.
        ReportHtml &= "<h1 align=""left"" style=""font-family:Arial;font-size:11pt;font-weight:normal""><b>REVISION CLOUDS FOUND: " & GlobalListOfRevisionToReport.Count & "</b><hr></h1>"
        ReportHtml &= "</td>"
        ReportHtml &= "</tr>"

        ReportHtml &= "<tr>"
        ReportHtml &= "<td style=""width: 100%; vertical-align: CENTER;"">"
        ReportHtml &= "<div align=""center""><table style=""width: 100%; vertical-align: CENTER; border-collapse: collapse; "" bgcolor=""#ffffff"" style=""text-align: Left; width: 100%;"" border=""0"" cellpadding=""3"" " & "cellspacing=""0"">"
        ReportHtml &= "<tbody>"

        ' Header cells must stay in the same order as the cells written for each revision in the
        ' loop, or the values land under the wrong headings.
        ReportHtml &= "<tr>"
        ReportHtml &= "<td style=""width: " & columnwidth & "%; vertical-align: CENTER; border: 1px solid black;"">"
        ReportHtml &= "SHEET NUMBER"
        ReportHtml &= "</td>"
        ReportHtml &= "<td style=""width: " & columnwidth & "%; vertical-align: CENTER; border: 1px solid black;"">"
        ReportHtml &= "SHEET NAME"
        ReportHtml &= "</td>"
        ReportHtml &= "<td style=""width: " & columnwidth & "%; vertical-align: CENTER; border: 1px solid black;"">"
        ReportHtml &= "DETAIL NUMBER"
        ReportHtml &= "</td>"
        ReportHtml &= "<td style=""width: " & columnwidth & "%; vertical-align: CENTER; border: 1px solid black;"">"
        ReportHtml &= "VIEW TITLE"
        ReportHtml &= "</td>"
        ReportHtml &= "<td style=""width: " & columnwidth & "%; vertical-align: CENTER; border: 1px solid black;"">"
        ReportHtml &= "ELEMENTID"
        ReportHtml &= "</td>"
        ReportHtml &= "<td style=""width: " & columnwidth & "%; vertical-align: CENTER; border: 1px solid black;"">"
        ReportHtml &= "REVISION NUMBER"
        ReportHtml &= "</td>"
        ReportHtml &= "<td style=""width: " & columnwidth & "%; vertical-align: CENTER; border: 1px solid black;"">"
        ReportHtml &= "REVISION DESCRIPTION"
        ReportHtml &= "</td>"
        ReportHtml &= "<td style=""width: " & columnwidth & "%; vertical-align: CENTER; border: 1px solid black;"">"
        ReportHtml &= "REVISION DATE"
        ReportHtml &= "</td>"
        ReportHtml &= "<td style=""width: " & columnwidth & "%; vertical-align: CENTER; border: 1px solid black;"">"
        ReportHtml &= "ISSUED TO"
        ReportHtml &= "</td>"
        ReportHtml &= "<td style=""width: " & columnwidth & "%; vertical-align: CENTER; border: 1px solid black;"">"
        ReportHtml &= "ISSUED BY"
        ReportHtml &= "</td>"
        ReportHtml &= "<td style=""width: " & columnwidth & "%; vertical-align: CENTER; border: 1px solid black;"">"
        ReportHtml &= "MARK"
        ReportHtml &= "</td>"
        ReportHtml &= "<td style=""width: " & columnwidth & "%; vertical-align: CENTER; border: 1px solid black;"">"
        ReportHtml &= "COMMENTS"
        ReportHtml &= "</td>"
        ReportHtml &= "<td style=""width: " & columnwidth & "%; vertical-align: CENTER; border: 1px solid black;"">"
        ReportHtml &= "CREATED BY"
        ReportHtml &= "</td>"
        ReportHtml &= "</tr>"


        ' Rows are sorted by sheet number and then by detail number. Both keys are strings, so
        ' they compare as text rather than as numbers: sheet "A10" sorts before "A9" because '1'
        ' comes before '9'.
        For Each MyRevision In GlobalListOfRevisionToReport.OrderBy(Function(c) c.SheetNumber).ThenBy(Function(c) c.ViewportDetailNumber)

            ReportHtml &= "<tr>"
            ReportHtml &= "<td style=""width: " & columnwidth & "%; vertical-align: CENTER; border: 1px solid black;"">"
            ReportHtml &= MyRevision.SheetNumber
            ReportHtml &= "</td>"
            ReportHtml &= "<td style=""width: " & columnwidth & "%; vertical-align: CENTER; border: 1px solid black;"">"
            ReportHtml &= MyRevision.SheetName
            ReportHtml &= "</td>"
            ReportHtml &= "<td style=""width: " & columnwidth & "%; vertical-align: CENTER; border: 1px solid black;"">"
            ReportHtml &= MyRevision.ViewportDetailNumber
            ReportHtml &= "</td>"
            ReportHtml &= "<td style=""width: " & columnwidth & "%; vertical-align: CENTER; border: 1px solid black;"">"
            ' Holds the viewport's title on the sheet, or the view name when that title was empty.
            ReportHtml &= MyRevision.TempTitleOnSheet
            ReportHtml &= "</td>"
            ReportHtml &= "<td style=""width: " & columnwidth & "%; vertical-align: CENTER; border: 1px solid black;"">"
            ReportHtml &= MyRevision.ElementID
            ReportHtml &= "</td>"
            ReportHtml &= "<td style=""width: " & columnwidth & "%; vertical-align: CENTER; border: 1px solid black;"">"
            ReportHtml &= MyRevision.RevisionNumber
            ReportHtml &= "</td>"
            ReportHtml &= "<td style=""width: " & columnwidth & "%; vertical-align: CENTER; border: 1px solid black;"">"
            ReportHtml &= MyRevision.RevisionName
            ReportHtml &= "</td>"
            ReportHtml &= "<td style=""width: " & columnwidth & "%; vertical-align: CENTER; border: 1px solid black;"">"
            ReportHtml &= MyRevision.RevisionDate
            ReportHtml &= "</td>"
            ReportHtml &= "<td style=""width: " & columnwidth & "%; vertical-align: CENTER; border: 1px solid black;"">"
            ReportHtml &= MyRevision.IssuedTo
            ReportHtml &= "</td>"
            ReportHtml &= "<td style=""width: " & columnwidth & "%; vertical-align: CENTER; border: 1px solid black;"">"
            ReportHtml &= MyRevision.IssuedBy
            ReportHtml &= "</td>"
            ReportHtml &= "<td style=""width: " & columnwidth & "%; vertical-align: CENTER; border: 1px solid black;"">"
            ReportHtml &= MyRevision.Mark
            ReportHtml &= "</td>"
            ReportHtml &= "<td style=""width: " & columnwidth & "%; vertical-align: CENTER; border: 1px solid black;"">"
            ReportHtml &= MyRevision.Comments
            ReportHtml &= "</td>"
            ReportHtml &= "<td style=""width: " & columnwidth & "%; vertical-align: CENTER; border: 1px solid black;"">"
            ReportHtml &= MyRevision.CreatedBy
            ReportHtml &= "</td>"
            ReportHtml &= "</tr>"

        Next

        ' Closes the nested data table, then the outer row and cell that contain it, and finally
        ' the outer table itself.
        ReportHtml &= "</tbody>"
        ReportHtml &= "</table>"
        ReportHtml &= "</td>"
        ReportHtml &= "</tr>"

        ReportHtml &= "</tbody>"
        ReportHtml &= "</table>"

        ' The viewer receives the finished HTML and the command data. Its mechanical-model combo
        ' box, that box's label and the hide-non-issues checkbox are hidden for this report.
        ' ShowDialog blocks until the viewer is closed.
        Dim RevReportViewer As New ReportViewer(ReportHtml, RevitCommandData)
        RevReportViewer.Text = "Revion Report"
        RevReportViewer.MechModelComboBox.Visible = False
        RevReportViewer.Label2.Visible = False
        RevReportViewer.CheckBoxHideNonIssues.Visible = False
        RevReportViewer.ShowDialog()

    End Sub


    ''' <summary>
    ''' The caller supplies the sheet context for one view. Every revision cloud the collector finds
    ''' in that view becomes a RevisionToReport stamped with that sheet number, name, detail number
    ''' and title. Only clouds whose revision matches the combo box selection are appended to the
    ''' shared list that DisplayRevisionReport reads.
    ''' </summary>
    Private Function AddToGlobalRevisionListFromView(ViewToReport As View,
                                                 SheetName As String,
                                                 SheetNumber As String,
                                                 ViewportDetailNumber As String,
                                                 TempTitleOnSheet As String)

        ' The collector is scoped to the view's Id, so it returns only elements in that view. The
        ' class filter with inverted False keeps RevisionCloud elements, and
        ' WhereElementIsNotElementType drops type elements.
        Dim myRevisionClouds As ICollection(Of Element) = New FilteredElementCollector(MyDoc, ViewToReport.Id).WherePasses(New ElementClassFilter(GetType(RevisionCloud), False)).WhereElementIsNotElementType.ToElements
        For Each cloud In myRevisionClouds
            ' The class filter admits only RevisionCloud elements, so this cast yields a cloud for
            ' every element the loop sees.
            Dim MyRevCloud = TryCast(cloud, RevisionCloud)

            Dim myRevisionToReport As New RevisionToReport

            myRevisionToReport.ElementID = cloud.Id.ToString
            myRevisionToReport.SheetNumber = SheetNumber
            myRevisionToReport.SheetName = SheetName

            myRevisionToReport.ViewportDetailNumber = ViewportDetailNumber

            ' TempTitleOnSheet is a ByVal parameter, so replacing it here affects only this call.
            ' For example, an empty title on a view named "Level 1" makes every cloud from that
            ' view report "Level 1".
            If TempTitleOnSheet = "" Then
                TempTitleOnSheet = ViewToReport.Name
            End If
            myRevisionToReport.TempTitleOnSheet = TempTitleOnSheet

            ' Each revision field starts as an empty string and is read only when the cloud
            ' exposes the built-in parameter, so a missing parameter leaves an empty cell instead
            ' of raising an error.
            Dim myRevisionName As String = ""
            Dim repName = MyRevCloud.Parameter(BuiltInParameter.REVISION_CLOUD_REVISION_DESCRIPTION)
            If repName IsNot Nothing Then
                myRevisionName = repName.AsString
            End If
            myRevisionToReport.RevisionName = myRevisionName

            Dim myRevisionNumber As String = ""
            Dim repNumber = MyRevCloud.Parameter(BuiltInParameter.REVISION_CLOUD_REVISION_NUM)
            If repNumber IsNot Nothing Then
                myRevisionNumber = repNumber.AsString
            End If
            myRevisionToReport.RevisionNumber = myRevisionNumber

            Dim myRevisionDate As String = ""
            Dim repDate = MyRevCloud.Parameter(BuiltInParameter.REVISION_CLOUD_REVISION_DATE)
            If repDate IsNot Nothing Then
                myRevisionDate = repDate.AsString
            End If
            myRevisionToReport.RevisionDate = myRevisionDate

            Dim myIssueTo As String = ""
            Dim repIssueTo = MyRevCloud.Parameter(BuiltInParameter.REVISION_CLOUD_REVISION_ISSUED_TO)
            If repIssueTo IsNot Nothing Then
                myIssueTo = repIssueTo.AsString
            End If
            myRevisionToReport.IssuedTo = myIssueTo

            Dim myIssuedBy As String = ""
            Dim repIssuedBy = MyRevCloud.Parameter(BuiltInParameter.REVISION_CLOUD_REVISION_ISSUED_BY)
            If repIssuedBy IsNot Nothing Then
                myIssuedBy = repIssuedBy.AsString
            End If
            myRevisionToReport.IssuedBy = myIssuedBy

            Dim myMark As String = ""
            ' Mark and Comments come from the general instance parameters that all model elements
            ' use, not from revision-specific ones.
            Dim repMark = MyRevCloud.Parameter(BuiltInParameter.ALL_MODEL_MARK)
            If repMark IsNot Nothing Then
                myMark = repMark.AsString
            End If
            myRevisionToReport.Mark = myMark

            Dim myComments As String = ""
            Dim repComments = MyRevCloud.Parameter(BuiltInParameter.ALL_MODEL_INSTANCE_COMMENTS)
            If repComments IsNot Nothing Then
                myComments = repComments.AsString
            End If
            myRevisionToReport.Comments = myComments

            Dim myCreatedBy As String = ""
            ' Any exception from the worksharing lookup is swallowed, so CreatedBy stays empty
            ' whenever the creator cannot be read, and the cloud is still reported.
            Try
                myCreatedBy = WorksharingUtils.GetWorksharingTooltipInfo(MyDoc, MyRevCloud.Id).Creator
            Catch ex As System.Exception
            End Try
            myRevisionToReport.CreatedBy = myCreatedBy

            ' Builds the key as number, colon, space, then description. For example, revision "3"
            ' with description "Issued for Permit" gives "3: Issued for Permit", and it must equal
            ' the combo box text exactly, including case and spacing.
            Dim myStringToMatchAgainst As String = myRevisionToReport.RevisionNumber & ": " & myRevisionToReport.RevisionName
            If RevisionToManageComboBox.Text = myStringToMatchAgainst Then
                GlobalListOfRevisionToReport.Add(myRevisionToReport)
            End If
        Next

    End Function

    Private Sub PhasedSpacesLinkLabel_LinkClicked(sender As Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles PhasedSpacesLinkLabel.LinkClicked
        MsgBox("Due to Revit API limitations, ALL spaces will be created on the current view phase.  To create spaces on same phase as rooms, " &
               "make sure you have phase mapping set up on your projects.  Open a view for each needed phase, and use the 'Only rooms in phase of " &
               "current view' option in this tool for each of those views/phases.", MsgBoxStyle.OkOnly, "Phased Spaces Instructions")
    End Sub

    Private Sub RecalcViewportPositionsForNewOrigin()
        ' Clears the selection first, so that when RunComputeSelected runs the selection holds
        ' only the cells marked by this loop.
        ManageViewsDataGridView.ClearSelection()
        Dim NeedsRecalc As Boolean = False

        For Each row As System.Windows.Forms.DataGridViewRow In ManageViewsDataGridView.Rows
            ' Column 9 is addressed by index, so moving grid columns changes which cell this test
            ' reads.
            If row.Cells(9).Value IsNot Nothing Then ' find rows with comps (we do not want to compute views without comps)
                Dim myCompValue As String = row.Cells(9).Value.ToString
                If myCompValue <> "" And myCompValue <> "<not computed>" Then 'select rows that have been computed (we want to recalc those)
                    row.Cells(9).Selected = True
                    NeedsRecalc = True
                End If
            End If
        Next

        ' When no row had a computed value, nothing is recomputed and the grid is left with no
        ' selection.
        If NeedsRecalc = True Then
            RunComputeSelected()
            ManageViewsDataGridView.ClearSelection()
            ' The linked view lists are refreshed only when viewport location management is
            ' checked, and the checkbox state is passed through.
            If ManageViewportLocationsCheckBox.Checked Then
                RefreshLinkedViewsLists(ManageViewportLocationsCheckBox.Checked)
            End If
        End If

    End Sub

    ''' <summary>
    ''' CheckedChanged fires both on the button being unchecked and on the one being checked. The
    ''' Checked test lets only the newly selected origin trigger a recalculation, so each switch
    ''' recomputes once.
    ''' </summary>
    Private Sub ViewportTopLeftRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles ViewportTopLeftRadioButton.CheckedChanged
        ' Skips events raised while the form is still setting its initial control values, before
        ' DoneInitializing is True.
        If DoneInitializing = False Then
            Exit Sub
        End If
        If ViewportTopLeftRadioButton.Checked = True Then
            RecalcViewportPositionsForNewOrigin()
        End If
    End Sub

    ''' <summary>
    ''' Follows the same guard-then-check pattern as the top-left handler, for the bottom-left
    ''' origin.
    ''' </summary>
    Private Sub ViewportBottomLeftRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles ViewportBottomLeftRadioButton.CheckedChanged
        If DoneInitializing = False Then
            Exit Sub
        End If
        If ViewportBottomLeftRadioButton.Checked = True Then
            RecalcViewportPositionsForNewOrigin()
        End If
    End Sub

    Private Sub ViewportTopCenterRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles ViewportTopCenterRadioButton.CheckedChanged
        If DoneInitializing = False Then
            Exit Sub
        End If
        If ViewportTopCenterRadioButton.Checked = True Then
            RecalcViewportPositionsForNewOrigin()
        End If
    End Sub

    Private Sub ViewportTopRightRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles ViewportTopRightRadioButton.CheckedChanged
        If DoneInitializing = False Then
            Exit Sub
        End If
        If ViewportTopRightRadioButton.Checked = True Then
            RecalcViewportPositionsForNewOrigin()
        End If
    End Sub

    Private Sub ViewportMiddleLeftRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles ViewportMiddleLeftRadioButton.CheckedChanged
        If DoneInitializing = False Then
            Exit Sub
        End If
        If ViewportMiddleLeftRadioButton.Checked = True Then
            RecalcViewportPositionsForNewOrigin()
        End If
    End Sub

    ''' <summary>
    ''' The middle-center origin uses the same guard, so only a user change after initialization
    ''' recomputes positions.
    ''' </summary>
    Private Sub ViewportMiddleCenterRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles ViewportMiddleCenterRadioButton.CheckedChanged
        If DoneInitializing = False Then
            Exit Sub
        End If
        If ViewportMiddleCenterRadioButton.Checked = True Then
            RecalcViewportPositionsForNewOrigin()
        End If
    End Sub

    Private Sub ViewportMiddleRightRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles ViewportMiddleRightRadioButton.CheckedChanged
        If DoneInitializing = False Then
            Exit Sub
        End If
        If ViewportMiddleRightRadioButton.Checked = True Then
            RecalcViewportPositionsForNewOrigin()
        End If
    End Sub

    Private Sub ViewportBottomCenterRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles ViewportBottomCenterRadioButton.CheckedChanged
        If DoneInitializing = False Then
            Exit Sub
        End If
        If ViewportBottomCenterRadioButton.Checked = True Then
            RecalcViewportPositionsForNewOrigin()
        End If
    End Sub

    ''' <summary>
    ''' The bottom-right origin is the last of the nine handlers sharing this pattern; each new
    ''' origin button needs its own copy.
    ''' </summary>
    Private Sub ViewportBottomRightRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles ViewportBottomRightRadioButton.CheckedChanged
        If DoneInitializing = False Then
            Exit Sub
        End If
        If ViewportBottomRightRadioButton.Checked = True Then
            RecalcViewportPositionsForNewOrigin()
        End If
    End Sub

    ''' <summary>
    ''' The button's caption doubles as the toggle state, so editing either caption string without
    ''' editing the comparison breaks the toggle.
    ''' </summary>
    Private Sub MaximizeButton_Click(sender As Object, e As EventArgs) Handles MaximizeButton.Click
        Dim columnStyles As System.Windows.Forms.TableLayoutColumnStyleCollection = TableLayoutPanel1.ColumnStyles
        If MaximizeButton.Text = "Hide 'per Project'" Then
            MaximizeButton.Text = "Show 'per Project'"
            ' Giving column 0 the full width and column 1 zero hides the 'per Project' column
            ' entirely; the other branch restores an even 50/50 split.
            columnStyles.Item(0).Width = 100
            columnStyles.Item(1).Width = 0
        Else
            MaximizeButton.Text = "Hide 'per Project'"
            columnStyles.Item(0).Width = 50
            columnStyles.Item(1).Width = 50
        End If
    End Sub

    ''' <summary>
    ''' Describes one view to insert: the preset it belongs to, the view's name and type as text,
    ''' and a model path.
    ''' </summary>
    Public Structure InsertViewsProperty
        Public PresetName As String
        Public ViewName As String
        Public ViewType As String
        Public ModelPath As String
    End Structure

    ''' <summary>
    ''' A sheet to create, identified by its number and name, both held as strings.
    ''' </summary>
    Public Structure SheetInfoToCreate
        Public Number As String
        Public Name As String
    End Structure

    ''' <summary>
    ''' Describes a view to create, with up to four view template names, a level name, an optional
    ''' sub-discipline override and the sheet number it should be placed on.
    ''' </summary>
    Public Structure ViewInfoToCreate
        Public Name As String
        Public LevelName As String
        Public SubDisciplineOverride As String
        Public ViewTemplateName1 As String
        Public ViewTemplateName2 As String
        Public ViewTemplateName3 As String
        Public ViewTemplateName4 As String
        Public ViewType As String
        Public PlaceOnSheetNum As String
    End Structure

    ''' <summary>
    ''' One row of the revision report. AddToGlobalRevisionListFromView fills every field as a
    ''' string, using an empty string for missing values, and DisplayRevisionReport writes the
    ''' fields out in header order.
    ''' </summary>
    Public Structure RevisionToReport
        Public ElementID As String
        Public SheetName As String
        Public SheetNumber As String
        Public ViewportDetailNumber As String
        Public TempTitleOnSheet As String
        Public RevisionName As String
        Public RevisionNumber As String
        Public RevisionDate As String
        Public IssuedTo As String
        Public IssuedBy As String
        Public Mark As String
        Public Comments As String
        Public CreatedBy As String
    End Structure

    ''' <summary>
    ''' One view as shown in the manage-views grid. Coordinates, scale and title offsets are kept as
    ''' strings, so they need parsing before any arithmetic.
    ''' </summary>
    Public Structure ViewInfoToManage
        Public ID As String
        Public Name As String
        Public SheetNum As String
        Public ScopeBox As String
        Public Scale As String
        Public Level As String
        Public ViewType As String
        Public Phase As String
        Public PhaseFilter As String
        Public X As String
        Public Y As String
        Public Title As String
        Public ViewportType As String
        Public ViewTitleLineLength As String
        Public ViewTitleOffsetX As String
        Public ViewTitleOffsetY As String
    End Structure
End Class

''' <summary>
''' An instance passed to a Revit copy operation answers every duplicate-type-name conflict the same
''' way: it ignores the arguments and never decides per type.
''' </summary>
Public Class MyCopyHandler
    Implements IDuplicateTypeNamesHandler
    Function OnDuplicateTypeNamesFound(ByVal args As DuplicateTypeNamesHandlerArgs) As DuplicateTypeAction Implements IDuplicateTypeNamesHandler.OnDuplicateTypeNamesFound
        ' Keep the types that already exist in the destination.
        Return DuplicateTypeAction.UseDestinationTypes
    End Function
End Class
