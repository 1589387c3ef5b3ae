' Runs when the form is first shown and fills it with data from MyDoc and its links. It stops the
' pending search timers, sets domain-dependent controls, and builds an HTML coordinate report for
' the host model and each loaded link, which it writes into WebBrowser1. It then loads the view,
' link, scope box, sheet and revision lists in a fixed order, with the step marker s2 naming the
' phase that failed if anything throws. The DoneInitializing flag is cleared around programmatic
' control changes so that handlers which test it, such as the mirrored level-name checkboxes,
' ignore those changes. The dependent-view search box is debounced through DependentSearchTimer.
' The revision-cloud button collects the checked sheets selected in the grid, walks each sheet and
' its viewports into GlobalListOfRevisionToReport, and then shows DisplayRevisionReport.
Imports System
Imports System.Data
Imports System.Math
Imports System.Collections
Imports System.Collections.Generic
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB.Events
Imports System.IO
Imports System.DirectoryServices

Partial Public Class ProjectSetup
  Inherits System.Windows.Forms.Form

  Private Sub ProjectSetup_Shown(sender As Object, e As EventArgs) Handles Me.Shown

    ' All four search timers are stopped first, so that a debounce tick left pending from before
    ' the form was shown does not run a list refresh on top of the initial load below.
    SearchTimer1.Stop()
    SheetsSearchTimer.Stop()
    InsertViewsSearchTimer.Stop()
    DependentSearchTimer.Stop()

    ' s2 is a step marker that is updated before each phase, and the final Catch shows it next to
    ' the exception message. For example, "A5" means the failure happened at or after
    ' RefreshLinkedDocumentLists and before the "A6" step.
    Dim s2 As String = ""
    Try
      s2 = "A1"
      'Lock View Template List on certain domains
      If System.Environment.UserDomainName.ToUpper.Contains("GARNETRA") Or Environment.UserDomainName.ToUpper = "TT" Then
        s2 = "A1a"
        s2 = "A1b"
        LockViewTemplateCheckBox.Checked = True
      End If

      s2 = "A2"
      ' This is the exact opposite of the test above, so the guide and video buttons are made
      ' visible only on other domains. They are never hidden here, so on matching domains they
      ' keep whatever visibility the designer gave them.
      If Not (System.Environment.UserDomainName.ToUpper.Contains("GARNETRA") Or Environment.UserDomainName.ToUpper = "TT") Then
        ViewUserGuideButton.Visible = True
        WatchVideoButton.Visible = True
      End If

      s2 = "A3"
      RefreshCurrentScopeBoxesLists()

      Dim htmlString As String

      ' Navigating to about:blank gives the control an empty page to write into, and OpenNew(True)
      ' replaces that page rather than adding a history entry.
      WebBrowser1.Navigate("about:blank")

      ' Mono's WebBrowser has no Document: the page is then written nowhere.
      If WebBrowser1.Document IsNot Nothing Then WebBrowser1.Document.OpenNew(True)

      ' The whole report is built as one string and written in a single call at the end. Each
      ' section is a row of the outer table opened below.
      htmlString = "<HTML>"

      'HTML Head is first
      htmlString &= "<head><meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8""><style type=""text/css"">BODY { border-style:solid;} .RoundedShadow{border-radius: 14px;box-shadow: 4px 4px 10px #888888;}.SquareShadow{box-shadow: 4px 4px 10px #888888;} </style>"
      htmlString &= "<TITLE>Coordinate Systems</TITLE></head><BODY bgcolor=""#ffffff"">"
      htmlString &= "<div align=""center""><table bgcolor=""#ffffff"" style=""text-align: Left; width: 100%;"" border=""0"" cellpadding=""3"" cellspacing=""0"">"
      htmlString &= "<tbody>"
      htmlString &= "<tr>"
      htmlString &= "<td style=""width: 100%; vertical-align: CENTER;"">"
      htmlString &= "<h1 align=""left"" style=""font-family:Arial;font-size:11pt;font-weight:normal"">Coordinate Systems Review<br><hr></h1>"
      htmlString &= "</td>"
      htmlString &= "</tr>"

      ' All three host points start at the origin, so if no project position or base point element
      ' is found they are shown as (0 , 0 , 0).
      Dim gluSharedCoords As XYZ = XYZ.Zero
      Dim gluProjectBasePoint As XYZ = XYZ.Zero
      Dim gluSurveyPt As XYZ = XYZ.Zero

      Dim ActiveProjectLocation As ProjectLocation = MyDoc.ActiveProjectLocation
      ' The project position at the internal origin is negated on every axis to give the value
      ' listed as Shared Coordinates. For example, an EastWest of 100 ft becomes X = -100.
      Dim ActiveProjectPosition As ProjectPosition = ActiveProjectLocation.GetProjectPosition(XYZ.Zero)
      If Not (ActiveProjectPosition Is Nothing) Then
        gluSharedCoords = New XYZ(ActiveProjectPosition.EastWest * -1, ActiveProjectPosition.NorthSouth * -1, ActiveProjectPosition.Elevation * -1)
      End If

      Dim myFilterElements1 As FilteredElementCollector = New FilteredElementCollector(MyDoc)
      ' Only the first element that casts to BasePoint is used. Its three BASEPOINT parameters are
      ' added to the negated shared offset.
      Dim myElements As System.Collections.Generic.IList(Of Element) = myFilterElements1.OfCategory(BuiltInCategory.OST_SharedBasePoint).WhereElementIsNotElementType.ToElements
      For Each tmpBasePoint As Element In myElements
        Dim tmpBasePoint2 As BasePoint = TryCast(tmpBasePoint, BasePoint)
        If Not (tmpBasePoint2 Is Nothing) Then
          ' Worked example: with shared coordinates of (-100, 0, 0) and an east/west parameter of
          ' 20, the survey point X is -80.
          gluSurveyPt = gluSharedCoords + New XYZ(tmpBasePoint2.Parameter(BuiltInParameter.BASEPOINT_EASTWEST_PARAM).AsDouble, tmpBasePoint2.Parameter(BuiltInParameter.BASEPOINT_NORTHSOUTH_PARAM).AsDouble, tmpBasePoint2.Parameter(BuiltInParameter.BASEPOINT_ELEVATION_PARAM).AsDouble)
          Exit For 'in case there are too many elements
        End If
      Next tmpBasePoint

      Dim myFilterElements2 As FilteredElementCollector = New FilteredElementCollector(MyDoc)
      ' The project base point is derived the same way as the survey point, from its own three
      ' parameters, and again only the first BasePoint counts.
      Dim myElements2 As System.Collections.Generic.IList(Of Element) = myFilterElements2.OfCategory(BuiltInCategory.OST_ProjectBasePoint).WhereElementIsNotElementType.ToElements
      For Each tmpProjectBasePoint As Element In myElements2
        Dim tmpProjectBasePoint2 As BasePoint = TryCast(tmpProjectBasePoint, BasePoint)
        If Not (tmpProjectBasePoint2 Is Nothing) Then
          gluProjectBasePoint = gluSharedCoords + New XYZ(tmpProjectBasePoint2.Parameter(BuiltInParameter.BASEPOINT_EASTWEST_PARAM).AsDouble, tmpProjectBasePoint2.Parameter(BuiltInParameter.BASEPOINT_NORTHSOUTH_PARAM).AsDouble, tmpProjectBasePoint2.Parameter(BuiltInParameter.BASEPOINT_ELEVATION_PARAM).AsDouble)
          Exit For 'in case there are too many elements
        End If
      Next

      htmlString &= "<tr>"
      htmlString &= "<td style=""width: 100%; vertical-align: CENTER;"">"
      ' HorizontalOffset only sets the left padding: 10 px for section headings and 30 px for the
      ' detail lines.
      Dim HorizontalOffset As Integer = 10
      htmlString &= "<p style=""padding:0px 0px 0px " & HorizontalOffset & "px;" & "font-family:Arial;font-size:10pt;font-weight:normal"">"
      htmlString &= "<u>Current Model</u></p>"
      htmlString &= "</td>"
      htmlString &= "</tr>"

      htmlString &= "<tr>"
      htmlString &= "<td style=""width: 100%; vertical-align: CENTER;"">"
      htmlString &= "<table style=""width: 100%; vertical-align: CENTER;"">"
      htmlString &= "<tbody>"
      htmlString &= "<tr>"
      htmlString &= "<td style=""width: 50%; vertical-align: top;"">"

      ' This nested two-column table puts labels in the left cell and values in the right cell,
      ' joined only by line order. The label lines and the value lines must therefore stay in the
      ' same sequence.
      HorizontalOffset = 30
      htmlString &= "<p style=""padding:0px 0px 0px " & HorizontalOffset & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">"
      htmlString &= "Origin:<br>"

      htmlString &= "<span style=""color:red;"">Project Base Point:</span><br>"
      htmlString &= "<span style=""color:blue;"">Shared Coordinates:</span><br>"
      htmlString &= "<span style=""color:green;"">Survey Point:</span></p>"
      htmlString &= "</td>"
      htmlString &= "<td style=""width: 50%; vertical-align: top;"">"

      HorizontalOffset = 30
      htmlString &= "<p style=""padding:0px 0px 0px " & HorizontalOffset & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">"
      ' In the host section the internal origin is always printed as zero, because every other
      ' host value is measured from it.
      htmlString &= "(0 , 0 , 0)<br>"
      ' Coordinates are held in feet, Revit's internal unit. ConvertFeetToProjectUnits converts
      ' each axis separately, and the result is rounded to 5 decimals before printing.
      htmlString &= "<span style=""color:red;"">(" & Math.Round(ConvertFeetToProjectUnits(gluProjectBasePoint.X), 5).ToString & " , " & Math.Round(ConvertFeetToProjectUnits(gluProjectBasePoint.Y), 5).ToString & " , " & Math.Round(ConvertFeetToProjectUnits(gluProjectBasePoint.Z), 5).ToString & ")</span><br>"
      htmlString &= "<span style=""color:blue;"">(" & Math.Round(ConvertFeetToProjectUnits(gluSharedCoords.X), 5).ToString & " , " & Math.Round(ConvertFeetToProjectUnits(gluSharedCoords.Y), 5).ToString & " , " & Math.Round(ConvertFeetToProjectUnits(gluSharedCoords.Z), 5).ToString & ")</span><br>"
      htmlString &= "<span style=""color:green;"">(" & Math.Round(ConvertFeetToProjectUnits(gluSurveyPt.X), 5).ToString & " , " & Math.Round(ConvertFeetToProjectUnits(gluSurveyPt.Y), 5).ToString & " , " & Math.Round(ConvertFeetToProjectUnits(gluSurveyPt.Z), 5).ToString & ")</span></p>"
      htmlString &= "</td>"
      htmlString &= "</tr>"
      htmlString &= "</tbody>"
      htmlString &= "</table>"
      htmlString &= "</td>"
      htmlString &= "</tr>"

      Dim myFilterElementsLinks As FilteredElementCollector = New FilteredElementCollector(MyDoc)
      ' The collector gathers placed link instances rather than link types, so each placement of a
      ' link gets its own section.
      Dim myLinkedInstances As System.Collections.Generic.IList(Of Element) = myFilterElementsLinks.OfCategory(BuiltInCategory.OST_RvtLinks).OfClass(GetType(RevitLinkInstance)).ToElements

      For Each tmpModelLink As Element In myLinkedInstances
        ' This Try is per link. An exception skips the rest of that link's work and moves to the
        ' next link without any message, and rows already appended for that link stay in the
        ' report.
        Try
          Dim gluModelName As String
          Dim gluModelRotationDegrees As Double
          Dim gluModelOriginPureCoords As XYZ
          Dim gluModelSharedCoords As XYZ
          Dim gluModelProjectBasePoint As XYZ
          Dim gluModelSurveyPt As XYZ

          Dim RevitLinkInstance1 As RevitLinkInstance = TryCast(tmpModelLink, RevitLinkInstance)
          If Not (RevitLinkInstance1 Is Nothing) Then
            Dim thisTranform As Transform = RevitLinkInstance1.GetTotalTransform

            ' The rotation comes from the transform's X basis vector as atan2(Y, X) in degrees,
            ' rounded to 5 places. For example, BasisX (1,0,0) gives 0 and BasisX (0,1,0) gives
            ' 90.
            gluModelRotationDegrees = Math.Round(Math.Atan2(thisTranform.BasisX.Y, thisTranform.BasisX.X) * 180 / Math.PI, 5)
            ' The transform origin is where the link's internal origin sits in host internal
            ' coordinates, in feet.
            gluModelOriginPureCoords = thisTranform.Origin

            gluModelSharedCoords = XYZ.Zero
            gluModelProjectBasePoint = XYZ.Zero
            gluModelSurveyPt = XYZ.Zero

            ' GetLinkDocument can return Nothing, and such a link is skipped by the Continue For
            ' below without writing any section.
            Dim gluDoc As Document = RevitLinkInstance1.GetLinkDocument
            If Not (gluDoc Is Nothing) Then
              gluModelName = Path.GetFileName(gluDoc.PathName)
              Dim ProjectLocation1 As ProjectLocation = gluDoc.ActiveProjectLocation
              Dim ProjectPosition1 As ProjectPosition = ProjectLocation1.GetProjectPosition(XYZ.Zero)
              If Not (ProjectPosition1 Is Nothing) Then
                ' The link's shared coordinates are its own negated project position shifted by
                ' the instance origin. Only this translation is applied, so the value is placed in
                ' host space.
                gluModelSharedCoords = New XYZ(ProjectPosition1.EastWest * -1, ProjectPosition1.NorthSouth * -1, ProjectPosition1.Elevation * -1) + gluModelOriginPureCoords
              End If

              Dim myFilterElements1Link As FilteredElementCollector = New FilteredElementCollector(gluDoc)
              Dim myElementsLink As System.Collections.Generic.IList(Of Element) = myFilterElements1Link.OfCategory(BuiltInCategory.OST_SharedBasePoint).WhereElementIsNotElementType.ToElements
              For Each tmpBasePoint As Element In myElementsLink
                Dim tmpBasePoint2 As BasePoint = TryCast(tmpBasePoint, BasePoint)
                ' The link survey point is derived like the host's, but it starts from the link's
                ' shared coordinates instead of the host's.
                If Not (gluSurveyPt Is Nothing) Then
                  gluModelSurveyPt = gluModelSharedCoords + New XYZ(tmpBasePoint2.Parameter(BuiltInParameter.BASEPOINT_EASTWEST_PARAM).AsDouble, tmpBasePoint2.Parameter(BuiltInParameter.BASEPOINT_NORTHSOUTH_PARAM).AsDouble, tmpBasePoint2.Parameter(BuiltInParameter.BASEPOINT_ELEVATION_PARAM).AsDouble)
                  Exit For 'in case there are too many elements
                End If
              Next tmpBasePoint

              Dim myFilterElements2Link As FilteredElementCollector = New FilteredElementCollector(gluDoc)
              Dim myElements2Link As System.Collections.Generic.IList(Of Element) = myFilterElements2Link.OfCategory(BuiltInCategory.OST_ProjectBasePoint).WhereElementIsNotElementType.ToElements
              For Each tmpProjectBasePoint As Element In myElements2Link
                Dim tmpProjectBasePoint2 As BasePoint = TryCast(tmpProjectBasePoint, BasePoint)
                If Not (tmpProjectBasePoint2 Is Nothing) Then
                  ' For the link project base point, its SharedPosition is added to the link's
                  ' shared coordinates, instead of reading the three parameters used in the host
                  ' section.
                  gluModelProjectBasePoint = gluModelSharedCoords + tmpProjectBasePoint2.SharedPosition
                  Exit For 'in case there are too many elements
                End If
              Next

            Else
              Continue For
            End If

            ' The link section repeats the host layout with an extra Rotation Degrees line. The
            ' label and value cells must therefore list the same five entries in the same order.
            htmlString &= "<tr>"
            htmlString &= "<td style=""width: 100%; vertical-align: CENTER;"">"
            HorizontalOffset = 10
            htmlString &= "<p style=""padding:0px 0px 0px " & HorizontalOffset & "px;" & "font-family:Arial;font-size:10pt;font-weight:normal"">"
            htmlString &= "<u>" & gluModelName & "</u></p>"
            htmlString &= "</td>"
            htmlString &= "</tr>"

            htmlString &= "<tr>"
            htmlString &= "<td style=""width: 100%; vertical-align: CENTER;"">"

            htmlString &= "<table style=""width: 100%; vertical-align: CENTER;"">"
            htmlString &= "<tbody>"
            htmlString &= "<tr>"
            htmlString &= "<td style=""width: 50%; vertical-align: top;"">"
            HorizontalOffset = 30
            htmlString &= "<p style=""padding:0px 0px 0px " & HorizontalOffset & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">"
            htmlString &= "Rotation Degrees:<br>"

            htmlString &= "Origin:<br>"

            htmlString &= "<span style=""color:red;"">Project Base Point:</span><br>"
            htmlString &= "<span style=""color:blue;"">Shared Coordinates:</span><br>"
            htmlString &= "<span style=""color:green;"">Survey Point:</span></p>"
            htmlString &= "</td>"
            htmlString &= "<td style=""width: 50%; vertical-align: top;"">"

            HorizontalOffset = 30
            htmlString &= "<p style=""padding:0px 0px 0px " & HorizontalOffset & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">"
            ' The rotation was already rounded when it was computed, so it is printed without unit
            ' conversion.
            htmlString &= gluModelRotationDegrees & "<br>"
            htmlString &= "(" & Math.Round(ConvertFeetToProjectUnits(gluModelOriginPureCoords.X), 5).ToString & " , " & Math.Round(ConvertFeetToProjectUnits(gluModelOriginPureCoords.Y), 5).ToString & " , " & Math.Round(ConvertFeetToProjectUnits(gluModelOriginPureCoords.Z), 5).ToString & ")<br>"
            htmlString &= "<span style=""color:red;"">(" & Math.Round(ConvertFeetToProjectUnits(gluModelProjectBasePoint.X), 5).ToString & " , " & Math.Round(ConvertFeetToProjectUnits(gluModelProjectBasePoint.Y), 5).ToString & " , " & Math.Round(ConvertFeetToProjectUnits(gluModelProjectBasePoint.Z), 5).ToString & ")</span><br>"
            htmlString &= "<span style=""color:blue;"">(" & Math.Round(ConvertFeetToProjectUnits(gluModelSharedCoords.X), 5).ToString & " , " & Math.Round(ConvertFeetToProjectUnits(gluModelSharedCoords.Y), 5).ToString & " , " & Math.Round(ConvertFeetToProjectUnits(gluModelSharedCoords.Z), 5).ToString & ")</span><br>"
            htmlString &= "<span style=""color:green;"">(" & Math.Round(ConvertFeetToProjectUnits(gluModelSurveyPt.X), 5).ToString & " , " & Math.Round(ConvertFeetToProjectUnits(gluModelSurveyPt.Y), 5).ToString & " , " & Math.Round(ConvertFeetToProjectUnits(gluModelSurveyPt.Z), 5).ToString & ")</span></p>"
            htmlString &= "</td>"
            htmlString &= "</tr>"
            htmlString &= "</tbody>"
            htmlString &= "</table>"
            htmlString &= "</td>"
            htmlString &= "</tr>"

          End If
        Catch ex As Exception

        End Try

      Next tmpModelLink

      ' These tags close the outer table opened at the start of the report.
      htmlString &= "</tbody>"
      htmlString &= "</table></div>"
      htmlString &= "</BODY></HTML>"

      'Writing html to the page
      If WebBrowser1.Document IsNot Nothing Then WebBrowser1.Document.Write(htmlString)

      s2 = "A4"
      ' Once the report is written, the view lists and then the linked document lists are loaded.
      ' The linked model combo must be filled before a default can be chosen for it below.
      RefreshProjectViewsLists(False)

      'Load lists for available links
      s2 = "A5"
      RefreshLinkedDocumentLists()

      s2 = "A6"
      ' The default selection is made with DoneInitializing off, so handlers gated on the flag
      ' ignore this programmatic change.
      DoneInitializing = False
      ' Index 0 is picked only when nothing is selected and the list has items. Setting index 0 on
      ' an empty combo would throw.
      If LinkedModelComboBox.SelectedIndex < 0 And LinkedModelComboBox.Items.Count > 0 Then LinkedModelComboBox.SelectedIndex = 0
      DoneInitializing = True

      s2 = "A7"

      Dim collector2 As FilteredElementCollector = New FilteredElementCollector(MyDoc)
      ' For each link type, the code looks for an open document whose title begins the type name
      ' and whose file name equals the combo text, ignoring case. It then sets the room-bounding
      ' combo from that type.
      Dim myElements9 As System.Collections.Generic.IList(Of Element) = collector2.OfCategory(BuiltInCategory.OST_RvtLinks).OfClass(GetType(RevitLinkType)).ToElements
      s2 = "A8"
      For Each LinkType As Element In myElements9
        Try
          Dim lOtherLink As RevitLinkType = TryCast(LinkType, RevitLinkType)
          ' Exit For below leaves only this loop over documents. The outer loop goes on, so a
          ' later matching link type overwrites the combo text.
          For Each m_AppDocument As Object In MyApp.Application.Documents
            Dim thisDoc As Document = CType(m_AppDocument, Document)
            If lOtherLink.Name.StartsWith(thisDoc.Title) Then
              If Path.GetFileName(thisDoc.PathName).ToLower() = LinkedModelComboBox.Text.ToLower Then

                Dim param5 As Parameter = lOtherLink.Parameter(BuiltInParameter.WALL_ATTR_ROOM_BOUNDING)
                ' A parameter value of 1 shows "True", and any other value shows "False". A
                ' missing parameter or a failed cast throws, and the per-type Catch absorbs it.
                If param5.AsInteger = 1 Then
                  IsRoomBoundingComboBox.Text = "True"
                Else
                  IsRoomBoundingComboBox.Text = "False"
                End If
                Exit For

              End If
            End If
          Next

        Catch ex As Exception
        End Try
      Next
      s2 = "A9"
      'Check all models in the linked items list
      For i As Integer = 0 To LinkedItemsCheckedListBox.Items.Count - 1
        LinkedItemsCheckedListBox.SetItemCheckState(i, CheckState.Checked)
      Next

      s2 = "A10"
      RefreshLinkedScopeBoxesLists()

      s2 = "A11"
      ' All linked scope boxes start out checked, after their list has been refreshed.
      For i As Integer = 0 To ScopeBoxesInLinkCheckedListBox.Items.Count - 1
        ScopeBoxesInLinkCheckedListBox.SetItemCheckState(i, CheckState.Checked)
      Next

      s2 = "A12"
      RefreshLinkedViewsLists(False)

      ' The revision combo is rebuilt with one entry per distinct "sequence: description" string.
      ' Each new entry is also set as the Text, so the last revision added ends up shown. For
      ' example, revisions 1 "Issue A" and 2 "Issue B" leave "2: Issue B" showing.
      RevisionToManageComboBox.Items.Clear()
      Dim AllRevisionList2 As ICollection(Of ElementId) = Revision.GetAllRevisionIds(MyDoc)
      For Each RevId As ElementId In AllRevisionList2
        Dim myRevision As Revision = CType(MyDoc.GetElement(RevId), Revision)
        If Not (myRevision Is Nothing) Then
          Dim ThisRevisionString As String
          Dim settings As RevisionSettings = RevisionSettings.GetRevisionSettings(MyDoc)
          If settings.RevisionNumbering = RevisionNumbering.PerProject Then
            ThisRevisionString = myRevision.SequenceNumber & ": " & myRevision.Description
          Else
            ThisRevisionString = myRevision.SequenceNumber & ": " & myRevision.Description
          End If

          ' A string already present is skipped, so two revisions with the same number and
          ' description appear only once.
          If Not (RevisionToManageComboBox.Items.Contains(ThisRevisionString)) Then
            RevisionToManageComboBox.Items.Add(ThisRevisionString)
            DoneInitializing = False
            RevisionToManageComboBox.Text = ThisRevisionString 'should be selected
            DoneInitializing = True
          End If
        End If
      Next

      ' The label Revit returns for VIEW_NAME is compared with the English text "view name". Any
      ' other label triggers TranslateGridHeaders.
      If Not (LabelUtils.GetLabelFor(BuiltInParameter.VIEW_NAME).ToLower() = "view name") Then
        TranslateGridHeaders()
      End If

      'Load available lists of Linked Sheets
      s2 = "A13"
      RefreshLinkedSheetsLists()
      s2 = "A14"
      RefreshCurrentSheetsLists()


    Catch ex As Exception
      ' Every failure in the load above ends here. The steps after the failing one do not run, and
      ' s2 tells which phase threw.
      MsgBox("Error code:" & s2 & vbNewLine & ex.Message, , "Error Loading")
    End Try

    Try
      ' Translation has its own Try after the main load, so it is still attempted even when
      ' loading failed.
      FileRoutines.TranslateThisForm(Me, True)
    Catch ex As Exception
      MsgBox("Unable to load Language Translations: " & ex.Message,, "Language Translation Error")
    End Try

  End Sub

  ''' <summary>
  ''' The two level-name checkboxes mirror each other. The flag is cleared while the partner is set,
  ''' so the partner's handler skips its work instead of echoing back. Then the sheet list or the
  ''' view list is refreshed, depending on which radio button is checked.
  ''' </summary>
  Private Sub LevelNameToComeAfterCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles LevelNameToComeAfterCheckBox.CheckedChanged
    If DoneInitializing = True Then
      DoneInitializing = False
      LevelNameToComeAfterCheckBox2.Checked = LevelNameToComeAfterCheckBox.Checked
      DoneInitializing = True
      If LinkSheetListRadioButton.Checked = True Then
        RefreshSheetListFromModifiedTemplate()
      End If
      If LinkViewsListRadioButton.Checked = True Then
        RefreshViewListFromModifiedTemplate()
      End If
    End If
  End Sub

  ''' <summary>
  ''' This is the mirror of the handler above, with the roles of the two checkboxes swapped.
  ''' </summary>
  Private Sub LevelNameToComeAfterCheckBox2_CheckedChanged(sender As Object, e As EventArgs) Handles LevelNameToComeAfterCheckBox2.CheckedChanged
    If DoneInitializing = True Then
      DoneInitializing = False
      LevelNameToComeAfterCheckBox.Checked = LevelNameToComeAfterCheckBox2.Checked
      DoneInitializing = True
      If LinkSheetListRadioButton.Checked = True Then
        RefreshSheetListFromModifiedTemplate()
      End If
      If LinkViewsListRadioButton.Checked = True Then
        RefreshViewListFromModifiedTemplate()
      End If
    End If
  End Sub

  ''' <summary>
  ''' Each keystroke restarts the timer, so the view list is refreshed only once typing pauses for
  ''' the timer's interval.
  ''' </summary>
  Private Sub DependentViewsSearchTextBox_TextChanged(sender As Object, e As EventArgs) Handles DependentViewsSearchTextBox.TextChanged

    DependentSearchTimer.Stop()
    DependentSearchTimer.Start()

  End Sub

  ''' <summary>
  ''' The timer is stopped first so each pause produces one refresh. Focus and the caret are then
  ''' put back at the end of the text, so the user can keep typing after the list is rebuilt.
  ''' </summary>
  Private Sub DependentSearchTimer_Tick(sender As Object, e As EventArgs) Handles DependentSearchTimer.Tick
    DependentSearchTimer.Stop()
    RefreshProjectViewsLists(False)
    DependentViewsSearchTextBox.Focus()
    Try
      DependentViewsSearchTextBox.Select(DependentViewsSearchTextBox.Text.Length, 0)
    Catch ex As Exception
      Dim sDummy As String = ""

    End Try

    ' A non-empty filter is shown by a yellow background, so the user can tell the view list is
    ' filtered.
    If Not (DependentViewsSearchTextBox.Text = "") Then
      DependentViewsSearchTextBox.BackColor = System.Drawing.Color.LightGoldenrodYellow
    Else
      DependentViewsSearchTextBox.BackColor = Nothing
    End If
  End Sub

  Private Sub ViewUserGuideButton_Click_1(sender As Object, e As EventArgs) Handles ViewUserGuideButton.Click

  End Sub

  ''' <summary>
  ''' Builds a revision report from the sheets selected in ManageSheetsDataGridView, covering each
  ''' sheet and every view placed on it.
  ''' </summary>
  Private Sub ButtonListSheetRevisionClouds_Click(sender As Object, e As EventArgs) Handles ButtonListSheetRevisionClouds.Click
    If ManageSheetsDataGridView.SelectedCells.Count > 0 Then

      ' The global list is cleared so the report covers only this run.
      GlobalListOfRevisionToReport.Clear()

      Dim UniqueSheetList As New List(Of ElementId)
      Dim SheetId As ElementId
      Dim ThisSheet As ViewSheet
      For Each cell1 As DataGridViewCell In ManageSheetsDataGridView.SelectedCells
        Dim sId As String = ""
        ' Column 0 holds the sheet element id as text, and rows where it is empty are skipped.
        ' Column 5 must read "true", in any case, for the sheet to be included.
        sId = ManageSheetsDataGridView.Rows(cell1.RowIndex).Cells(0).EditedFormattedValue
        If sId = "" Then
          Continue For
        End If

        SheetId = New ElementId(CInt(sId))
        ' Several selected cells in one row give the same id, so UniqueSheetList keeps one entry
        ' per sheet. For example, three cells selected in a row add that sheet once.
        If Not (UniqueSheetList.Contains(SheetId)) Then
          Dim TempBool As String = ""
          TempBool = ManageSheetsDataGridView.Rows(cell1.RowIndex).Cells(5).EditedFormattedValue
          If TempBool.ToLower = "true" Then
            UniqueSheetList.Add(SheetId)
          End If
        End If

      Next

      ProgressBottomLabel.Text = "Gathering Revision Data.."
      ' The progress Maximum equals the sheet count, and Value rises by one per sheet, so it ends
      ' at Maximum unless the run is cancelled.
      ProgressBarBottom.Maximum = UniqueSheetList.Count 'Selected Sheets in ManageSheetsDataGridView
      ProgressBottomLabel.Visible = True
      ProgressBarBottom.Visible = True
      ProgressBottomLabel.Refresh()
      ProgressCancelButton.Visible = True
      ProgressBarBottom.Value = 0
      Dim SheetNumber As String
      For Each SheetId In UniqueSheetList
        ProgressBarBottom.Value = ProgressBarBottom.Value + 1
        ' Every third sheet the bar is repainted and DoEvents runs. This lets a click on the
        ' Cancel button be handled and set HasCancelled mid-loop.
        If (ProgressBarBottom.Value Mod 3) = 0 Then
          ProgressBarBottom.Refresh()
          System.Windows.Forms.Application.DoEvents()
        End If    ' Force Repaint

        If HasCancelled = True Then
          MsgBox("User Cancelled.", , "User Cancelled")
          ProgressCancelButton.Visible = False
          Exit For
        End If

        SheetNumber = ""
        ThisSheet = TryCast(MyDoc.GetElement(SheetId), ViewSheet)
        If Not (ThisSheet Is Nothing) Then
          If HasCancelled = True Then
            Exit For
          End If

          ' The sheet itself is added with an empty detail number and title. Its viewports are
          ' then added with their own values.
          SheetNumber = AddToGlobalRevisionListFromView(ThisSheet, ThisSheet.Name, ThisSheet.SheetNumber, "", "")

          'Getting viewports here
          Dim VPList As ICollection(Of ElementId) = ThisSheet.GetAllViewports
          For Each VPId As ElementId In VPList
            If HasCancelled = True Then
              Exit For
            End If

            ' Each viewport is resolved to its view through ViewId. The detail number comes from
            ' the viewport and the title from the view's description parameter.
            Dim ThisViewPort As Viewport = CType(MyDoc.GetElement(VPId), Viewport)
            Dim ThisViewportId As ElementId = ThisViewPort.ViewId
            Dim ThisView As View = CType(MyDoc.GetElement(ThisViewportId), View)
            If Not (ThisView Is Nothing) Then
              Dim sDetailNumber As String = ""
              Dim paramDetailNumber As Parameter = ThisViewPort.Parameter(BuiltInParameter.VIEWPORT_DETAIL_NUMBER)
              If Not (paramDetailNumber Is Nothing) Then
                sDetailNumber = paramDetailNumber.AsString()
              End If

              Dim sViewTitle As String = ""
              Dim paramViewTitle As Parameter = ThisView.Parameter(BuiltInParameter.VIEW_DESCRIPTION)
              If Not (paramViewTitle Is Nothing) Then
                sViewTitle = paramViewTitle.AsString
              End If

              SheetNumber = AddToGlobalRevisionListFromView(ThisView, ThisSheet.Name, ThisSheet.SheetNumber, sDetailNumber, sViewTitle)
            End If
          Next
        End If
      Next

      ' The progress controls and HasCancelled are reset so the next run starts fresh. The report
      ' is shown even after a cancel, using whatever was gathered.
      ProgressBottomLabel.Text = "Finishing..."
      ProgressBarBottom.Value = 0
      ProgressBottomLabel.Visible = False
      ProgressBarBottom.Visible = False
      HasCancelled = False
      ProgressCancelButton.Visible = False

      DisplayRevisionReport()

    Else
      ' This message appears when no grid cells are selected.
      MsgBox("Select multiple sheets above first by click-and-drag, CTRL key, or SHIFT key.", , "No Sheets Selected")
    End If
  End Sub

End Class
