' Holds three independent pieces of the form: a point-spacing routine that lays points along a
' line or arc, geometry helpers that pick a planar face and compare vectors, and a button handler
' that exports revision clouds to a spreadsheet. The export runs in two passes over shared
' progress-bar and cancel-button controls. The first pass turns every revision cloud into one or
' more RevisionInfo records. It reads the cloud's parameters and decodes its workset name to find
' the sheet or view it sits on, using BoundingBoxesOverlap to match dependent views. The second
' pass drops duplicates, resolves sheet element ids and writes the rows into a copy of a workbook
' template stored as a resource.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.Attributes

Imports System.Management

Imports System.IO
Imports System.Runtime.InteropServices
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Tolerance shared by IsEqual and IsParallel; in IsParallel it is compared against an angle in
    ''' radians.
    ''' </summary>
    Private Const _eps As Double = 0.000000001

    ''' <summary>
    ''' Returns evenly spaced points along the location, followed by one extra XYZ(0, 0, d) that is
    ''' not a point: d is the distance from the last placed point to EndPoint, so callers must strip
    ''' this final element. RemainderDistance carries spacing over from a previous segment. Any
    ''' LocationType other than LINE, ARC or CIRCLE falls through and returns Nothing.
    ''' </summary>
    Private Function GetPointsFromCurveAndSpacing(CurrentLocationInfo As LocationInformation, Spacing As Double, RemainderDistance As Double, MinDistanceFromCorners As Double) As List(Of XYZ)
        Dim ReturnPoints As New List(Of XYZ)
        Dim Direction As XYZ
        If CurrentLocationInfo.LocationType = "LINE" Then
            ' Starting the count at minus the remainder makes the first step land Spacing −
            ' RemainderDistance along the line. For example, Spacing 10 and remainder 4 put the
            ' first point 6 from StartPoint.
            Dim DistanceTraveled As Double = -RemainderDistance
            Direction = New XYZ(CurrentLocationInfo.EndPoint.X - CurrentLocationInfo.StartPoint.X, CurrentLocationInfo.EndPoint.Y - CurrentLocationInfo.StartPoint.Y, CurrentLocationInfo.EndPoint.Z - CurrentLocationInfo.StartPoint.Z).Normalize
            ' The walk starts behind StartPoint by the remainder, so adding Spacing once reaches
            ' the first real position.
            Dim NewPoint As XYZ = CurrentLocationInfo.StartPoint - RemainderDistance * Direction
            ' The loop continues while the next step would still fall before EndPoint, measured as
            ' straight-line length.
            Do While DistanceTraveled + Spacing < GetDistanceBetweenTwoPoints(CurrentLocationInfo.StartPoint, CurrentLocationInfo.EndPoint)
                NewPoint = NewPoint + Spacing * Direction
                ' A point is kept only when it is farther than MinDistanceFromCorners from both
                ' ends of the segment.
                If NewPoint.DistanceTo(CurrentLocationInfo.StartPoint) > MinDistanceFromCorners And NewPoint.DistanceTo(CurrentLocationInfo.EndPoint) > MinDistanceFromCorners Then
                    ReturnPoints.Add(NewPoint)
                    DistanceTraveled += Spacing
                Else
                    ' A point too close to EndPoint ends the walk, because every later step would
                    ' be closer still.
                    If NewPoint.DistanceTo(CurrentLocationInfo.EndPoint) < MinDistanceFromCorners Then
                        Exit Do
                    Else
                        ' A point too close to StartPoint is pushed forward by the corner distance
                        ' and kept. Later steps are measured from this shifted point.
                        If NewPoint.DistanceTo(CurrentLocationInfo.StartPoint) < MinDistanceFromCorners Then
                            NewPoint = NewPoint + MinDistanceFromCorners * Direction
                            ReturnPoints.Add(NewPoint)
                            DistanceTraveled += MinDistanceFromCorners
                        End If
                    End If
                End If
            Loop
            ' The leftover distance becomes the next segment's RemainderDistance, so spacing can
            ' continue across segment joins.
            Dim LastSpace As Double = ReturnPoints.Last.DistanceTo(CurrentLocationInfo.EndPoint)
            ReturnPoints.Add(New XYZ(0, 0, LastSpace))
            Return ReturnPoints
        ElseIf CurrentLocationInfo.LocationType = "ARC" Or CurrentLocationInfo.LocationType = "CIRCLE" Then
            ' Despite its name, DegreesTraveled holds arc length traveled in model units, which is
            ' compared to Length.
            Dim DegreesTraveled As Double = 0
            Dim TotalAngle As Double
            Dim AngleTraveled As Double = 0
            Dim NewPoint As XYZ = CurrentLocationInfo.StartPoint
            Dim AngleToBeTraveled As Double
            Dim NewX As Double
            Dim NewY As Double
            ' Each step rotates the current point about CenterPoint by the central angle whose
            ' chord equals Spacing. The points are spaced by straight-line distance, not by arc
            ' length.
            Do While DegreesTraveled < CurrentLocationInfo.Length
                ' Half the central angle is asin(chord/2 / r). For r = 10 and Spacing = 2, this
                ' gives asin(0.1) ≈ 0.10017, so each step turns about 0.20034 rad.
                AngleToBeTraveled = Math.Asin(Spacing / 2 / CurrentLocationInfo.Radius)
                TotalAngle = 2 * AngleToBeTraveled
                If Not CurrentLocationInfo.Normal Is Nothing Then
                    ' A downward normal means the arc runs clockwise in plan, so the rotation sign
                    ' is flipped to follow the curve's direction.
                    If CurrentLocationInfo.Normal.Z < 0 Then TotalAngle = -TotalAngle
                End If
                ' Applies the standard 2D rotation matrix to the offset from the centre and then
                ' adds the centre back. Z is kept unchanged, so the rotation happens in a
                ' horizontal plane.
                NewX = (Math.Cos(TotalAngle)) * (NewPoint.X - CurrentLocationInfo.CenterPoint.X) - (Math.Sin(TotalAngle)) * (NewPoint.Y - CurrentLocationInfo.CenterPoint.Y) + CurrentLocationInfo.CenterPoint.X
                NewY = (Math.Sin(TotalAngle)) * (NewPoint.X - CurrentLocationInfo.CenterPoint.X) + (Math.Cos(TotalAngle)) * (NewPoint.Y - CurrentLocationInfo.CenterPoint.Y) + CurrentLocationInfo.CenterPoint.Y
                NewPoint = New XYZ(NewX, NewY, NewPoint.Z)
                AngleTraveled += TotalAngle
                ' This reduces to r·|angle|, the arc length swept so far. With r = 10 it is about
                ' 2.0034 per step in the example above.
                DegreesTraveled = Math.Abs(2 * Math.PI * CurrentLocationInfo.Radius * (AngleTraveled / (2 * Math.PI)))
                ' A step that would reach or pass the arc's length is discarded rather than placed
                ' beyond the end.
                If DegreesTraveled < CurrentLocationInfo.Length Then
                    ReturnPoints.Add(NewPoint)
                Else
                    Exit Do
                End If
            Loop
            Dim LastSpace As Double = ReturnPoints.Last.DistanceTo(CurrentLocationInfo.EndPoint)
            ReturnPoints.Add(New XYZ(0, 0, LastSpace))
            Return ReturnPoints
        End If
    End Function

    ''' <summary>
    ''' Among planar faces of the element's solids that are parallel or antiparallel to the given
    ''' normal, returns the one with the smallest value of (p − origin)·(−faceNormal). Non-solid
    ''' geometry and curved faces are ignored. It returns Nothing when no face qualifies.
    ''' </summary>
    Private Shared Function GetClosestFace(e As Element, p As XYZ, normal As XYZ, opt As Options) As Face
        Dim closestFaceSoFar As Face = Nothing, distSquared As Double = Double.MaxValue
        Dim geoElem As GeometryElement = e.get_Geometry(opt)
        For Each geoObj As GeometryObject In geoElem
            Dim CurrentSolid As Solid = TryCast(geoObj, Solid)
            If CurrentSolid IsNot Nothing Then
                Dim facearr As FaceArray = CurrentSolid.Faces
                For Each CurrentFace As Face In facearr
                    Dim pf As PlanarFace = TryCast(CurrentFace, PlanarFace)
                    If pf IsNot Nothing AndAlso IsParallel(normal, pf.FaceNormal) Then
                        ' The value is a signed distance, not a square. For a point inside a
                        ' solid, every face's outward normal points away from p, so the value is
                        ' the positive distance to that face's plane.
                        Dim vec As XYZ = p - pf.Origin, dotproduct As Double = vec.DotProduct(-pf.FaceNormal)
                        If dotproduct < distSquared Then
                            closestFaceSoFar = CurrentFace
                            distSquared = dotproduct
                        End If
                    End If
                Next
            End If
        Next
        Return closestFaceSoFar
    End Function

    ''' <summary>
    ''' AngleTo gives an angle between 0 and π, so both same-direction and opposite-direction
    ''' vectors count as parallel.
    ''' </summary>
    Public Shared Function IsParallel(ByVal a As XYZ, ByVal b As XYZ) As Boolean
        Dim Angle As Double = a.AngleTo(b)
        Return _eps > Angle OrElse IsEqual(Angle, Math.PI)
    End Function

    Public Shared Function IsEqual(ByVal a As Double, ByVal b As Double) As Boolean
        Return Math.Abs(a - b) < _eps
    End Function

    ''' <summary>
    ''' Pass one collects revision clouds and builds a RevisionInfo for each cloud-to-sheet
    ''' relation. Pass two removes duplicate sheet/revision pairs and finds sheet ids. The rows are
    ''' then written into a copy of the template workbook. HasCancelled is polled in both passes.
    ''' </summary>
    Private Sub ListOfRevisedSheetsButton_Click(sender As Object, e As EventArgs) Handles ListOfRevisedSheetsButton.Click

        AdditionalToolsCancelButton.Visible = True
        HasCancelled = False
        AdditionalToolsProgressBar.Visible = True
        AdditionalProgressLabel.Text = "Processing Revisions"
        AdditionalProgressLabel.Visible = True

        ' Sheet and view placement is decoded from the workset name, which carries the view's
        ' identity only in workshared models.
        If MyDoc.IsWorkshared = False Then
            MsgBox("This tool will only work in a workshared model and will now exit.", MsgBoxStyle.OkOnly, "Worksharing Required")
            Exit Sub
        End If

        Dim RevisionCollector As FilteredElementCollector = New FilteredElementCollector(MyDoc)
        Dim catFilter As ElementCategoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_RevisionClouds)
        ' The inverted class filter keeps instances and drops element types from the category.
        Dim eTypeFilter As ElementFilter = New ElementClassFilter(GetType(ElementType), True)
        Dim cFilter As ElementFilter = New LogicalAndFilter(catFilter, eTypeFilter)
        Dim AllRevisionClouds As ICollection(Of Element) = RevisionCollector.WherePasses(cFilter).ToElements()

        Dim ViewCollector As FilteredElementCollector = New FilteredElementCollector(MyDoc)
        Dim catFilterV As ElementCategoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_Views)
        Dim eTypeFilterV As ElementFilter = New ElementClassFilter(GetType(ElementType), True)
        Dim cFilterV As ElementFilter = New LogicalAndFilter(catFilterV, eTypeFilterV)
        Dim AllViews As ICollection(Of Element) = ViewCollector.WherePasses(cFilterV).ToElements()

        AdditionalToolsProgressBar.Value = 0
        AdditionalToolsProgressBar.Maximum = AllRevisionClouds.Count

        Dim AllRevisions As New List(Of RevisionInfo)

        For Each RevisionItem As Element In AllRevisionClouds
            AdditionalToolsProgressBar.Value = AdditionalToolsProgressBar.Value + 1
            ' Every tenth item the bar is repainted and queued UI messages are processed. This
            ' lets HasCancelled change while the loop runs.
            If AdditionalToolsProgressBar.Value Mod 10 = 0 Then AdditionalToolsProgressBar.Refresh() : System.Windows.Forms.Application.DoEvents()
            If HasCancelled = True Then Exit For

            Dim CurrentRevision As New RevisionInfo
            Dim CurrentRevisionCloud As FamilyInstance = TryCast(RevisionItem, FamilyInstance)

            CurrentRevision.RevisionType = RevisionItem.Name

            Dim IntParamIterator As ParameterSetIterator = RevisionItem.Parameters.GetEnumerator()
            ' The workset parameter is matched by its localized display label instead of a fixed
            ' English string.
            Dim WorksetLabel As String = LabelUtils.GetLabelFor(BuiltInParameter.ELEM_PARTITION_PARAM)
            While IntParamIterator.MoveNext()
                Dim CurrentParameter As Parameter = IntParamIterator.Current
                ' Parameters are matched by display name without regard to case. Any missing
                ' parameter simply leaves its field Nothing.
                If UCase(CurrentParameter.Definition.Name) = UCase("Issued by") Then
                    CurrentRevision.RevisionIssuedBy = CurrentParameter.AsString()
                ElseIf UCase(CurrentParameter.Definition.Name) = UCase("Revision Date") Then
                    CurrentRevision.RevisionDate = CurrentParameter.AsString()
                ElseIf UCase(CurrentParameter.Definition.Name) = UCase("Revision Number") Then
                    CurrentRevision.RevisionNumber = CurrentParameter.AsString()
                ElseIf UCase(CurrentParameter.Definition.Name) = UCase(WorksetLabel) Then
                    ' The workset parameter's integer value is a workset id. It is resolved to a
                    ' name by scanning the document's user worksets.
                    Dim Worksets As FilteredWorksetCollector = New FilteredWorksetCollector(MyDoc)
                    Worksets.OfKind(WorksetKind.UserWorkset)
                    For Each WorksetItem As Workset In Worksets
                        If WorksetItem.Kind = WorksetKind.UserWorkset Then
                            If CurrentParameter.AsInteger = WorksetItem.Id.IntegerValue Then
                                CurrentRevision.RevisionWorkset = WorksetItem.Name
                                Exit For
                            End If
                        End If
                    Next
                ElseIf UCase(CurrentParameter.Definition.Name) = UCase("Issued to") Then
                    CurrentRevision.RevisionIssuedTo = CurrentParameter.AsString()
                End If
            End While

            Try
                ' View-specific elements sit in a workset named like View "Sheet: A101 - Plan".
                ' The sheet number starts at index 13, after View, a space, the quote and "Sheet:
                ' ". For that string, " - " is at 17, so the number is Substring(13, 4) = A101.
                ' The name is Substring(20, 25 − 17 − 4) = Plan, which drops the closing quote.
                If CurrentRevision.RevisionWorkset.StartsWith("View " & Chr(34) & "Sheet:") Then
                    CurrentRevision.RevisionSheetName = CurrentRevision.RevisionWorkset.Substring(CurrentRevision.RevisionWorkset.IndexOf(" - ") + 3, CurrentRevision.RevisionWorkset.Length - CurrentRevision.RevisionWorkset.IndexOf(" - ") - 4)
                    CurrentRevision.RevisionSheetNumber = CurrentRevision.RevisionWorkset.Substring(13, CurrentRevision.RevisionWorkset.IndexOf(" - ") - 13)
                Else
                    ' The view name is the text after ": ", minus the closing quote.
                    Dim ViewName As String = CurrentRevision.RevisionWorkset.Substring(CurrentRevision.RevisionWorkset.IndexOf(":") + 2, CurrentRevision.RevisionWorkset.Length - CurrentRevision.RevisionWorkset.IndexOf(":") - 3)
                    Dim ViewCategory As ViewType
                    ' The prefix chooses the ViewType used to tell apart views that share a name
                    ' across types. Prefixes not listed leave ViewCategory at its default value.
                    If CurrentRevision.RevisionWorkset.StartsWith("View " & Chr(34) & "Drafting View:") Then
                        ViewCategory = ViewType.DraftingView
                    ElseIf CurrentRevision.RevisionWorkset.StartsWith("View " & Chr(34) & "Floor Plan:") Then
                        ViewCategory = ViewType.FloorPlan
                    ElseIf CurrentRevision.RevisionWorkset.StartsWith("View " & Chr(34) & "Reflected Ceiling Plan:") Then
                        ViewCategory = ViewType.CeilingPlan
                    ElseIf CurrentRevision.RevisionWorkset.StartsWith("View " & Chr(34) & "Section:") Then
                        ViewCategory = ViewType.Section
                    ElseIf CurrentRevision.RevisionWorkset.StartsWith("View " & Chr(34) & "Area Plan") Then
                        ViewCategory = ViewType.AreaPlan
                    ElseIf CurrentRevision.RevisionWorkset.StartsWith("View " & Chr(34) & "Elevation") Then
                        ViewCategory = ViewType.Elevation
                    ElseIf CurrentRevision.RevisionWorkset.StartsWith("View " & Chr(34) & "Legend") Then
                        ViewCategory = ViewType.Legend
                    ElseIf CurrentRevision.RevisionWorkset.StartsWith("View " & Chr(34) & "Structural Plan") Then
                        ViewCategory = ViewType.EngineeringPlan
                    End If
                    ' Only the first non-template view with matching name and type is used,
                    ' because of the Exit For below.
                    For Each ViewItem As Element In AllViews
                        Dim NewView As Autodesk.Revit.DB.View = TryCast(ViewItem, Autodesk.Revit.DB.View)
                        If Not NewView Is Nothing And Not NewView.IsTemplate Then
                            If NewView.Name = ViewName And NewView.ViewType = ViewCategory Then
                                Dim IntParamIterator22 As ParameterSetIterator = ViewItem.Parameters.GetEnumerator()
                                While IntParamIterator22.MoveNext()
                                    Dim CurrentParameter As Parameter = IntParamIterator22.Current
                                    If UCase(CurrentParameter.Definition.Name) = UCase("Sheet Name") Then
                                        CurrentRevision.RevisionSheetName = CurrentParameter.AsString()
                                    ElseIf UCase(CurrentParameter.Definition.Name) = UCase("Sheet Number") Then
                                        CurrentRevision.RevisionSheetNumber = CurrentParameter.AsString()
                                    End If
                                End While
                                ' A legend not found on any sheet is still reported, using
                                ' "Legend" as the sheet number and the view's name as the sheet
                                ' name.
                                If NewView.ViewType = ViewType.Legend And CurrentRevision.RevisionSheetNumber Is Nothing Then
                                    CurrentRevision.RevisionSheetNumber = "Legend"
                                    CurrentRevision.RevisionSheetName = NewView.Name
                                End If
                                ' Dependent views can sit on other sheets. A cloud whose bounding
                                ' box, taken in a dependent view, overlaps that view's extent is
                                ' also reported for that view's sheet.
                                Dim ids As ICollection(Of ElementId) = NewView.GetDependentViewIds()
                                For Each CurrentElementId As ElementId In ids
                                    Dim elementFound As Element = MyDoc.GetElement(CurrentElementId)
                                    Dim AlternateView As Autodesk.Revit.DB.View = TryCast(elementFound, Autodesk.Revit.DB.View)
                                    If Not AlternateView Is Nothing Then
                                        Dim boundingBoxView As BoundingBoxXYZ = AlternateView.get_BoundingBox(AlternateView)
                                        Dim boundingBoxFamInst As BoundingBoxXYZ = RevisionItem.get_BoundingBox(AlternateView)
                                        If BoundingBoxesOverlap(boundingBoxView, boundingBoxFamInst) Then
                                            Dim IntParamIterator2 As ParameterSetIterator = AlternateView.Parameters.GetEnumerator()
                                            While IntParamIterator2.MoveNext()
                                                Dim CurrentParameter As Parameter = IntParamIterator2.Current
                                                If UCase(CurrentParameter.Definition.Name) = UCase("Sheet Name") Then
                                                    If CurrentRevision.RevisionSheetName Is Nothing Then
                                                        CurrentRevision.RevisionSheetName = CurrentParameter.AsString()
                                                    Else
                                                        ' When a sheet field is already filled, the record
                                                        ' built so far is added before the field is
                                                        ' overwritten with the dependent view's value. The
                                                        ' other sheet field is cleared so it can be refilled
                                                        ' from the same view.
                                                        AllRevisions.Add(CurrentRevision)
                                                        CurrentRevision.RevisionSheetNumber = Nothing
                                                        CurrentRevision.RevisionSheetName = CurrentParameter.AsString()
                                                    End If
                                                ElseIf UCase(CurrentParameter.Definition.Name) = UCase("Sheet Number") Then
                                                    If CurrentRevision.RevisionSheetNumber Is Nothing Then
                                                        CurrentRevision.RevisionSheetNumber = CurrentParameter.AsString()
                                                    Else
                                                        AllRevisions.Add(CurrentRevision)
                                                        CurrentRevision.RevisionSheetName = Nothing
                                                        CurrentRevision.RevisionSheetNumber = CurrentParameter.AsString()
                                                    End If
                                                End If
                                            End While
                                        End If
                                    End If
                                Next
                                Exit For
                            End If
                        End If
                    Next
                End If
            Catch ex As Exception
                ' Any parsing or lookup failure is ignored. The record is still added below with
                ' whatever fields were gathered before the error.
                Dim ErrorMessage As String = ""
            End Try

            AllRevisions.Add(CurrentRevision)

        Next

        AdditionalToolsCancelButton.Visible = False
        AdditionalToolsProgressBar.Visible = False
        AdditionalProgressLabel.Visible = False

        If HasCancelled Then
            MsgBox("User Cancelled.", MsgBoxStyle.OkOnly, "User Cancelled")
            HasCancelled = False
            Exit Sub
        End If

        AdditionalToolsProgressBar.Value = 0
        AdditionalToolsProgressBar.Maximum = AllRevisions.Count
        AdditionalToolsProgressBar.Visible = True
        AdditionalToolsCancelButton.Visible = True
        AdditionalProgressLabel.Text = "Calculating Sheet ElementID's"
        AdditionalProgressLabel.Visible = True

        ' Sized for the worst case of no duplicates. Only the first CurrentIndex rows are filled
        ' and written out. The columns are revision number, type, date, issued by, issued to,
        ' sheet number, sheet name and sheet id.
        Dim RevisionData(AllRevisions.Count - 1, 7) As String
        Dim CurrentIndex As Integer = 0

        Dim SheetCollector As FilteredElementCollector = New FilteredElementCollector(MyDoc)
        Dim catFilter22 As ElementCategoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_Sheets)
        Dim eTypeFilter22 As ElementFilter = New ElementClassFilter(GetType(ElementType), True)
        Dim cFilter22 As ElementFilter = New LogicalAndFilter(catFilter22, eTypeFilter22)
        Dim AllSheets As ICollection(Of Element) = SheetCollector.WherePasses(cFilter22).ToElements()

        For Each RevisionItem As RevisionInfo In AllRevisions
            AdditionalToolsProgressBar.Value = AdditionalToolsProgressBar.Value + 1
            If AdditionalToolsProgressBar.Value Mod 10 = 0 Then AdditionalToolsProgressBar.Refresh() : System.Windows.Forms.Application.DoEvents()
            If HasCancelled = True Then Exit For

            Dim IsAlreadyAdded As Boolean = False
            ' Linear scan over rows already written. A record is a duplicate when both its sheet
            ' number and its revision number match an earlier row.
            For CurrentRevisionIndex As Integer = 0 To CurrentIndex - 1
                If RevisionData(CurrentRevisionIndex, 5) = RevisionItem.RevisionSheetNumber And RevisionData(CurrentRevisionIndex, 0) = RevisionItem.RevisionNumber Then
                    IsAlreadyAdded = True
                    Exit For
                End If
            Next
            ' Records with no sheet number are dropped, so clouds whose workset decoding failed
            ' never reach the spreadsheet.
            If IsAlreadyAdded = False And Not RevisionItem.RevisionSheetNumber Is Nothing Then
                For Each SheetItem As Element In AllSheets
                    Dim Sheet As ViewSheet = TryCast(SheetItem, ViewSheet)
                    ' The sheet id is found by matching sheet number. If no sheet matches, the id
                    ' column keeps whatever the record already held.
                    If Sheet.SheetNumber = RevisionItem.RevisionSheetNumber Then
                        RevisionItem.RevisionSheetElementID = Sheet.Id.ToString
                        Exit For
                    End If
                Next
                RevisionData(CurrentIndex, 0) = RevisionItem.RevisionNumber
                RevisionData(CurrentIndex, 1) = RevisionItem.RevisionType
                RevisionData(CurrentIndex, 2) = RevisionItem.RevisionDate
                RevisionData(CurrentIndex, 3) = RevisionItem.RevisionIssuedBy
                RevisionData(CurrentIndex, 4) = RevisionItem.RevisionIssuedTo
                RevisionData(CurrentIndex, 5) = RevisionItem.RevisionSheetNumber
                RevisionData(CurrentIndex, 6) = RevisionItem.RevisionSheetName
                RevisionData(CurrentIndex, 7) = RevisionItem.RevisionSheetElementID
                CurrentIndex = CurrentIndex + 1
            End If
        Next

        AdditionalToolsCancelButton.Visible = False
        AdditionalToolsProgressBar.Visible = False
        AdditionalProgressLabel.Visible = False

        ' Nothing is written when every record was a duplicate or had no sheet number.
        If CurrentIndex = 0 Then
            MsgBox("There are no Sheet Revisions to export.  Only revision clouds that are related to sheets or views on sheets qualify for export.", MsgBoxStyle.OkOnly, "No Revisions To Export")
            Exit Sub
        End If

        Dim SaveFileDialog2 As New SaveFileDialog()
        Dim ExcelPath As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Dim PersonalpathFT As String = ExcelPath & "\BradeRia Files\"
        ' The default export folder under My Documents is created on every run so that the save
        ' dialog can open in it.
        My.Computer.FileSystem.CreateDirectory(PersonalpathFT)
        Dim RevisionSheetExportFileLocation As String = PersonalpathFT

        SaveFileDialog2.FileName = "Revision Sheet List.xlsx"
        SaveFileDialog2.InitialDirectory = RevisionSheetExportFileLocation
        SaveFileDialog2.Filter = "Excel files|*.xls;*.xlsx;*.xlsm|All files (*.*)|*.*"

        Dim DLResult As DialogResult = SaveFileDialog2.ShowDialog()
        If DLResult = DialogResult.OK Then
            Dim FileName As String = SaveFileDialog2.FileName
            Try
                ' Copies the embedded template workbook to the chosen path. A failure here is
                ' ignored, and the open call below then works with whatever file is at that path.
                File.WriteAllBytes(FileName, My.Resources.RevisionSheetList)
            Catch ex As Exception
                Dim ErrorMessage As String = ""
            End Try
            InitializeExcel(FileName, True, Excel.XlWindowState.xlMaximized, False)

            Dim rng As Excel.Range
            ' Data starts at A2, leaving row 1 to the template.
            rng = mExcelWorksheet.Range("A2")
            ' Resizing to CurrentIndex × 8 matches the filled part of RevisionData. One Value
            ' assignment then writes the whole block in a single call.
            rng = rng.Resize(CurrentIndex, 8)
            rng.Value = RevisionData

            Try
                mExcelApplication.WindowState = Excel.XlWindowState.xlMaximized
            Catch ex As Exception
                Dim ErrorMessage As String = ""
            End Try
            Try
                ' If setting the first window fails, every workbook window is made visible in turn
                ' instead, with errors ignored.
                mExcelWorkbook.Windows(1).Visible = True
            Catch ex As Exception
                Try
                    For Each XLWindow As Excel.Window In mExcelWorkbook.Windows
                        XLWindow.Visible = True
                    Next
                Catch ex4 As Exception
                End Try
            End Try
            Try
                mExcelApplication.ScreenUpdating = True
            Catch ex As Exception
                Dim ErrorMessage As String = ""
            End Try

            ' The workbook is saved with the exported rows in place before the completion message
            ' is shown.
            mExcelWorkbook.Save()

            MsgBox("Finished exporting to file: " & FileName, MsgBoxStyle.OkOnly, "Finished Export")
        End If
    End Sub

    ''' <summary>
    ''' Tests overlap in X and Y only; Z is ignored. On each axis it asks whether either box has a
    ''' min or max strictly inside the other's interval. X ranges [0, 10] and [5, 15] overlap
    ''' because 10 lies in (5, 15). Identical ranges [0, 10] and [0, 10] do not, because no endpoint
    ''' is strictly inside.
    ''' </summary>
    Private Function BoundingBoxesOverlap(BoundingBoxA As BoundingBoxXYZ, BoundingBoxB As BoundingBoxXYZ) As Boolean
        If ((BoundingBoxA.Min.X > BoundingBoxB.Min.X And BoundingBoxA.Min.X < BoundingBoxB.Max.X) Or (BoundingBoxA.Max.X > BoundingBoxB.Min.X And BoundingBoxA.Max.X < BoundingBoxB.Max.X) Or (BoundingBoxB.Min.X > BoundingBoxA.Min.X And BoundingBoxB.Min.X < BoundingBoxA.Max.X) Or (BoundingBoxB.Max.X > BoundingBoxA.Min.X And BoundingBoxB.Max.X < BoundingBoxA.Max.X)) Then
            ' Both axes must pass. The first failing axis returns False.
            If ((BoundingBoxA.Min.Y > BoundingBoxB.Min.Y And BoundingBoxA.Min.Y < BoundingBoxB.Max.Y) Or (BoundingBoxA.Max.Y > BoundingBoxB.Min.Y And BoundingBoxA.Max.Y < BoundingBoxB.Max.Y) Or (BoundingBoxB.Min.Y > BoundingBoxA.Min.Y And BoundingBoxB.Min.Y < BoundingBoxA.Max.Y) Or (BoundingBoxB.Max.Y > BoundingBoxA.Min.Y And BoundingBoxB.Max.Y < BoundingBoxA.Max.Y)) Then Return True
            Return False
        End If
        Return False
    End Function
End Class
