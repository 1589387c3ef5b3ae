' Runs one DraftXL project entry from start to finish. It reads drawing commands from an Excel
' range, either a "Sheet_[A1:B2]" address read here or a named range read elsewhere, optionally on
' a background worker. It then drops duplicate commands and merges collinear lines, writes a DXF
' when a CAD file is given, and draws into a Revit drafting view when a view name is given. Text
' notes are realigned in a second transaction after drawing. Form-level state such as ProgCurrent,
' GlobalListOfDrawingCommands, HasCancelled, CompletedAllThreads and ListOfTextElementsToMove
' carries data between these steps and the background read. A separate function builds the path of
' the per-project history text file.
Option Strict Off
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Exceptions
Imports Autodesk.Revit.ApplicationServices

Imports System.Math
Imports Autodesk.Revit.DB.Architecture

Partial Public Class DraftXL
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Steps run in a fixed order: read Excel, close Excel, shorten the command list, write DXF,
    ''' draw in Revit, then realign text. Each step works on the list the step before it produced.
    ''' </summary>
    Private Sub RunDrawingCommandsFromDXLFile(ByVal CurrentDraftXLProjectFile As DraftXLProjectFile)
        'Set Focus to DraftXL
        SetForegroundWindow(Me.Handle)

        Dim MyGeneralTools As New GeneralTools
        Dim MyListOfDrawingCommands As New List(Of DrawingCommand)
        Dim PathAndFile As String = CurrentDraftXLProjectFile.Source
        ' Only a leading %UserProfile% token is expanded, so "%UserProfile%\Docs\a.xlsx" becomes
        ' "<profile folder>\Docs\a.xlsx". Any other environment token is left as written and will
        ' fail the File.Exists check.
        If CurrentDraftXLProjectFile.Source.StartsWith("%UserProfile%") Then
            Dim MyUserProfile As String = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
            PathAndFile = CurrentDraftXLProjectFile.Source.Replace("%UserProfile%", MyUserProfile)
        End If
        Try
            If System.IO.File.Exists(PathAndFile) Then
                ' A range written as SheetName_[A1:D20] is read directly from that sheet. Anything
                ' without both "_[" and ":" is treated as a named range.
                If CurrentDraftXLProjectFile.Range.Contains("_[") And CurrentDraftXLProjectFile.Range.Contains(":") Then
                    Dim OpenReadOnly As Boolean = CheckBoxOpenReadOnly.Checked

                    ' The workbook opens minimized. The read-only flag comes from the form's check
                    ' box, so a workbook open elsewhere can still be read.
                    InitializeExcel(PathAndFile, True, Microsoft.Office.Interop.Excel.XlWindowState.xlMinimized, OpenReadOnly)

                    Dim SheetName As String = CurrentDraftXLProjectFile.Range.Substring(0, CurrentDraftXLProjectFile.Range.IndexOf("_["))
                    ' The sheet name is everything before "_[", and the -3 drops "_[" and the
                    ' closing "]". For "Sheet1_[A1:B5]", IndexOf gives 6, so SheetName is "Sheet1"
                    ' and RangeName is Substring(8, 14-6-3=5), which is "A1:B5".
                    Dim RangeName As String = CurrentDraftXLProjectFile.Range.Substring(CurrentDraftXLProjectFile.Range.IndexOf("_[") + 2, CurrentDraftXLProjectFile.Range.Length - CurrentDraftXLProjectFile.Range.IndexOf("_[") - 3)

                    'Find Sheet for Range, Set as Global
                    Dim MySheet As Microsoft.Office.Interop.Excel.Worksheet
                    Dim MySheetFound As Boolean = False
                    ' mExcelWorksheet is shared form state, so the matched sheet stays set for
                    ' later Excel calls. The loop does not exit on a match.
                    For Each MySheet In mExcelWorkbook.Worksheets
                        If MySheet.Name = SheetName Then
                            mExcelWorksheet = MySheet
                            MySheetFound = True
                        End If
                    Next

                    Dim MyRange As Microsoft.Office.Interop.Excel.Range = Nothing
                    If MySheetFound Then
                        ' A malformed address makes Range throw. The exception is swallowed so
                        ' MyRange stays Nothing and the check below reports it.
                        Try
                            MyRange = mExcelWorksheet.Range(RangeName)
                        Catch ex As Exception
                        End Try
                    End If

                    ' Excel is closed before leaving so the workbook is not left open after a bad
                    ' sheet name or address.
                    If MyRange Is Nothing Then
                        MsgBox("Error reading specified range", MsgBoxStyle.OkOnly, "Read error")
                        CloseExcelWithoutSave()
                        Exit Sub
                    End If
                    Dim UseMultipleThreads As Boolean

                    UseMultipleThreads = CheckBoxUseMultipleThreads.Checked

                    ProgCurrent = 0
                    ' The progress bar counts one step per row of the range. ProgCurrent is reset
                    ' so the background read starts counting from zero.
                    ProgressBar1.Maximum = MyRange.Rows.Count
                    ProgressLabel.Text = "Creating drawing commands from Excel file..." & mExcelWorkbook.Name

                    ' The global import options must be set before either read path runs, because
                    ' both paths use GlobalXLImportOptions.
                    SetGlobalXLImportOptionsFromDXLFile(CurrentDraftXLProjectFile)
                    If Not UseMultipleThreads Then
                        MyListOfDrawingCommands = GetDrawingCommandsFromExcelRange(MyRange, False, GlobalXLImportOptions)
                    Else
                        ' The background read gets its input and returns its output through
                        ' form-level globals, not through arguments. The output list is cleared
                        ' first so commands from an earlier run are not mixed in.
                        GlobalListOfDrawingCommands.Clear()
                        GlobalExcelRange = MyRange
                        CompletedAllThreads = False
                        ReadRangeDataBackgroundWorker = New System.ComponentModel.BackgroundWorker
                        ReadRangeDataBackgroundWorker.RunWorkerAsync()
                        ' The UI thread polls every 100 ms until CompletedAllThreads or
                        ' HasCancelled turns True. DoEvents keeps the form responsive and lets a
                        ' cancel click arrive. If neither flag is ever set, this loop does not
                        ' end.
                        Do 'Wait for file import to complete
                            If HasCancelled = True Then Exit Do
                            If CompletedAllThreads = True Then Exit Do
                            ' ProgCurrent is read under _lockObject, the same lock object used for
                            ' updates to the count during the read.
                            SyncLock _lockObject
                                ProgressBar1.Value = ProgCurrent
                            End SyncLock
                            ProgressBar1.Refresh()
                            System.Windows.Forms.Application.DoEvents()
                            Threading.Thread.Sleep(100)
                        Loop
                        ' After a cancel, this still takes whatever commands the shared list holds
                        ' at that point.
                        MyListOfDrawingCommands = GlobalListOfDrawingCommands
                    End If

                    ' Screen updating is turned back on and the minimized workbook's windows are
                    ' made visible before the workbook is closed without saving.
                    mExcelApplication.ScreenUpdating = True

                    'Close the workbook
                    Dim ExcelWindow As Microsoft.Office.Interop.Excel.Window
                    For Each ExcelWindow In mExcelWorkbook.Windows
                        ExcelWindow.Visible = True
                    Next
                    CloseExcelWithoutSave()
                    Try
                        System.Runtime.InteropServices.Marshal.ReleaseComObject(ExcelWindow)
                        System.Runtime.InteropServices.Marshal.ReleaseComObject(MyRange)
                        System.Runtime.InteropServices.Marshal.ReleaseComObject(MySheet)
                    Catch ex As Exception
                    End Try
                Else
                    ' The named-range path does its own reading, and Excel is closed here once it
                    ' returns.
                    MyListOfDrawingCommands = GetDrawingCommandsFromExcelNamedRange(CurrentDraftXLProjectFile)

                    CloseExcelWithoutSave()
                End If

            Else
                MsgBox("Source file not found: " & PathAndFile, MsgBoxStyle.OkOnly, "File Not Found")
                Exit Sub
            End If
        Catch ex As Exception
            System.Windows.Forms.Application.DoEvents()
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Error")
            Exit Sub
        End Try
        ' Pending UI messages are processed before the form is brought forward again and the long
        ' post-processing steps begin.
        System.Windows.Forms.Application.DoEvents()

        'Set Focus to DraftXL
        SetForegroundWindow(Me.Handle)

        ' The list starts empty rather than Nothing; a missing source file or an error caught
        ' above has already left the routine. Only a reader that returns Nothing stops here.
        If MyListOfDrawingCommands Is Nothing Then
            ProgressBar1.Value = 0
            ProgressLabel.Text = ""
            MsgBox("No Valid Elements Found to Import: " & CurrentDraftXLProjectFile.Range, MsgBoxStyle.OkOnly, "Import Incomplete")
            Exit Sub
        End If

        'Begin Shorter drawing commands by eliminating duplicates
        ProgressBar1.Value = 0
        ProgressLabel.Text = "Optimizing Commands..."
        Me.Refresh()
        ' Distinct removes commands that DrawingCommand's own equality treats as equal. Merging
        ' then runs twice, because the first pass lengthens some lines in place. A lengthened line
        ' can then cover lines that were kept earlier, and the second pass drops those.
        MyListOfDrawingCommands = MyListOfDrawingCommands.Distinct().ToList
        ProgressLabel.Text = "Optimizing Commands....."
        MyListOfDrawingCommands = MergeDrawingCommandLines(MyListOfDrawingCommands)
        MyListOfDrawingCommands = MergeDrawingCommandLines(MyListOfDrawingCommands)
        'End shortening time

        ProgressBar1.Value = 0
        ProgressLabel.Text = "Creating CAD .dxf file..." & CurrentDraftXLProjectFile.CADFile
        Me.Refresh()
        ' DXF output is skipped when the project entry names no CAD file. The Revit step below is
        ' skipped the same way when no view name is given.
        If CurrentDraftXLProjectFile.CADFile <> "" Then
            WriteDXFFromDrawingCommands(MyListOfDrawingCommands, CurrentDraftXLProjectFile.CADFile)
        End If

        ProgressBar1.Value = 0
        ProgressLabel.Text = ""

        If CurrentDraftXLProjectFile.RevitView <> "" Then
            Dim MyDraftingView As View
            ' If no view comes back, the active view is left unchanged, and MyDraftingView is
            ' passed on as Nothing.
            MyDraftingView = CreateOrReplaceDraftingView(MyDoc, MyUIDoc, CurrentDraftXLProjectFile.RevitView, True)
            If MyDraftingView IsNot Nothing Then
                MyUIDoc.ActiveView = MyDraftingView
            End If

            ' Everything drawn, including any line styles that have to be created, is part of this
            ' one transaction. The drawing shows up as a single undo step.
            Dim t As New Transaction(MyDoc, "Draw on drafting view")
            Using (t)
                ' The list is cleared before drawing so it holds only text notes created in this
                ' run. It is read back after the commit.
                ListOfTextElementsToMove.Clear()
                t.Start()
                ' The three line styles are stored in globals so the drawing routine can use them.
                ' They are fetched inside the transaction because creating a missing style changes
                ' the document.
                GlobalThickLineStyle = GetOrCreateThickLineStyle(MyDoc)
                GlobalMediumLineStyle = GetOrCreateNormalLineStyle(MyDoc)
                GlobalThinLineStyle = GetOrCreateThinLineStyle(MyDoc)
                CreateDraftingViewFromDrawingCommands(MyListOfDrawingCommands, MyDraftingView, MyDoc, MyUIDoc)
                t.Commit()
            End Using
            'Move Drafting view text elements after drawing commands
            Dim NewTransaction1 As New Transaction(MyDoc, "Drafting View Alignment")
            ' Text is realigned in a separate transaction after the first has committed, so each
            ' note's bounding box is read from the finished drawing rather than from its requested
            ' position.
            NewTransaction1.Start()
            For Each MyTextElementToMove As TextElementToMove In ListOfTextElementsToMove
                Dim MyTextElement As Element = MyDoc.GetElement(MyTextElementToMove.TextElementID)
                Dim MyTextNote As TextNote = TryCast(MyTextElement, TextNote)
                ' Entries whose element is not a TextNote, or has no bounding box in the view, are
                ' skipped without moving anything.
                If MyTextNote Is Nothing Then Continue For
                Dim NewBoundingBox As BoundingBoxXYZ = MyTextElement.BoundingBox(MyDraftingView)
                Dim OldCoord As XYZ = MyTextNote.Coord
                If NewBoundingBox Is Nothing Then Continue For
                'Adjustment for Justification Error
                Dim AdjMinY As Double = NewBoundingBox.Min.Y
                Dim AdjMaxY As Double = NewBoundingBox.Max.Y
                Dim AdjMinX As Double = NewBoundingBox.Min.X
                Dim AdjMaxX As Double = NewBoundingBox.Max.X
                ' For text at 90 degrees, codes 2, 5 and 8 use the box's mid-height and codes 1, 4
                ' and 7 use its bottom edge. Each gets a small fixed offset added.
                If MyTextElementToMove.TextAngle = 90 Then
                    If MyTextElementToMove.Justification = 2 Or MyTextElementToMove.Justification = 5 Or MyTextElementToMove.Justification = 8 Then
                        ' Example: a box from Y 10.0 to 10.5 gives a reference Y of 10.25 + 1/480
                        ' ≈ 10.2521. With a target Y of 10.0, the note moves down by about 0.2521
                        ' and keeps its X.
                        Dim MyXYZ As New XYZ(MyTextElementToMove.TextNewLocation.X, ((AdjMaxY + AdjMinY) / 2) + 1 / 480, OldCoord.Z)
                        MyGeneralTools.MoveAtoB(MyDoc, MyTextNote, MyXYZ, MyTextElementToMove.TextNewLocation)
                    ElseIf MyTextElementToMove.Justification = 1 Or MyTextElementToMove.Justification = 4 Or MyTextElementToMove.Justification = 7 Then
                        Dim MyXYZ As New XYZ(MyTextElementToMove.TextNewLocation.X, AdjMinY + (1 / 218.1818181818182), OldCoord.Z)
                        MyGeneralTools.MoveAtoB(MyDoc, MyTextNote, MyXYZ, MyTextElementToMove.TextNewLocation)
                    End If
                    ' This X adjustment is separate from the Y one above. A code such as 5 matches
                    ' in both blocks and gets two moves.
                    If MyTextElementToMove.Justification = 4 Or MyTextElementToMove.Justification = 5 Or MyTextElementToMove.Justification = 6 Then
                        Dim MyXYZ As New XYZ(((AdjMaxX + AdjMinX) / 2), MyTextElementToMove.TextNewLocation.Y, MyTextElementToMove.TextNewLocation.Z)
                        MyGeneralTools.MoveAtoB(MyDoc, MyTextNote, MyXYZ, MyTextElementToMove.TextNewLocation)
                    ElseIf MyTextElementToMove.Justification = 7 Or MyTextElementToMove.Justification = 8 Or MyTextElementToMove.Justification = 9 Then
                        Dim MyXYZ As New XYZ(AdjMaxX + (1 / 600), MyTextElementToMove.TextNewLocation.Y, MyTextElementToMove.TextNewLocation.Z)
                        MyGeneralTools.MoveAtoB(MyDoc, MyTextNote, MyXYZ, MyTextElementToMove.TextNewLocation)
                    End If
                ElseIf MyTextElementToMove.TextAngle = -90 Then
                    ' For text at -90 degrees, the code groups differ from the 90-degree case.
                    ' Codes 2, 5 and 8 use mid-height, and codes 3, 6 and 9 use the bottom edge.
                    If MyTextElementToMove.Justification = 2 Or MyTextElementToMove.Justification = 5 Or MyTextElementToMove.Justification = 8 Then
                        Dim MyXYZ As New XYZ(MyTextElementToMove.TextNewLocation.X, ((AdjMaxY + AdjMinY) / 2) + 1 / 480, OldCoord.Z)
                        MyGeneralTools.MoveAtoB(MyDoc, MyTextNote, MyXYZ, MyTextElementToMove.TextNewLocation)
                    ElseIf MyTextElementToMove.Justification = 3 Or MyTextElementToMove.Justification = 6 Or MyTextElementToMove.Justification = 9 Then
                        Dim MyXYZ As New XYZ(MyTextElementToMove.TextNewLocation.X, AdjMinY + (1 / 218.1818181818182), OldCoord.Z)
                        MyGeneralTools.MoveAtoB(MyDoc, MyTextNote, MyXYZ, MyTextElementToMove.TextNewLocation)
                    End If
                    If MyTextElementToMove.Justification = 4 Or MyTextElementToMove.Justification = 5 Or MyTextElementToMove.Justification = 6 Then
                        Dim MyXYZ As New XYZ(((AdjMaxX + AdjMinX) / 2), MyTextElementToMove.TextNewLocation.Y, MyTextElementToMove.TextNewLocation.Z)
                        MyGeneralTools.MoveAtoB(MyDoc, MyTextNote, MyXYZ, MyTextElementToMove.TextNewLocation)
                    ElseIf MyTextElementToMove.Justification = 1 Or MyTextElementToMove.Justification = 2 Or MyTextElementToMove.Justification = 3 Then
                        ' In the X direction, codes 1, 2 and 3 take the right edge plus 1/600.
                        ' Codes 7, 8 and 9 take the left edge minus 1/600.
                        Dim MyXYZ As New XYZ(AdjMaxX + (1 / 600), MyTextElementToMove.TextNewLocation.Y, MyTextElementToMove.TextNewLocation.Z)
                        MyGeneralTools.MoveAtoB(MyDoc, MyTextNote, MyXYZ, MyTextElementToMove.TextNewLocation)
                    ElseIf MyTextElementToMove.Justification = 7 Or MyTextElementToMove.Justification = 8 Or MyTextElementToMove.Justification = 9 Then
                        Dim MyXY7 As New XYZ(AdjMinX - (1 / 600), MyTextElementToMove.TextNewLocation.Y, MyTextElementToMove.TextNewLocation.Z)
                        MyGeneralTools.MoveAtoB(MyDoc, MyTextNote, MyXY7, MyTextElementToMove.TextNewLocation)
                    End If
                Else
                    ' At any other angle, only codes 4 to 9 move. Point A keeps the note's current
                    ' X, so the note also shifts in X by the difference between its current X and
                    ' the target X. Codes 1, 2 and 3 are left where they were drawn.
                    If MyTextElementToMove.Justification = 4 Or MyTextElementToMove.Justification = 5 Or MyTextElementToMove.Justification = 6 Then
                        Dim MyXYZ As New XYZ(OldCoord.X, ((AdjMaxY + AdjMinY) / 2) + 1 / 480, OldCoord.Z)
                        MyGeneralTools.MoveAtoB(MyDoc, MyTextNote, MyXYZ, MyTextElementToMove.TextNewLocation)
                    ElseIf MyTextElementToMove.Justification = 7 Or MyTextElementToMove.Justification = 8 Or MyTextElementToMove.Justification = 9 Then
                        Dim MyXYZ As New XYZ(OldCoord.X, AdjMinY + (1 / 218.1818181818182), OldCoord.Z)
                        MyGeneralTools.MoveAtoB(MyDoc, MyTextNote, MyXYZ, MyTextElementToMove.TextNewLocation)
                    End If
                End If
            Next
            ' All realignment moves are committed together as one undo step.
            NewTransaction1.Commit()
            'Reset the view
            Dim MyUIView1 As Autodesk.Revit.UI.UIView
            ' The UIView showing the document's active view is found and zoomed to fit, so the new
            ' drawing fills the window.
            Dim openUIViews As Object = MyUIDoc.GetOpenUIViews()
            For Each MyUIView1 In openUIViews
                If MyUIView1.ViewId = MyDoc.ActiveView.Id Then
                    MyUIView1.ZoomToFit()
                    Exit For
                End If
            Next
        End If

        ' The cancel flag is reset so the next run's background read does not stop at once.
        HasCancelled = False
        ProgressBar1.Value = 0
        ProgressLabel.Text = ""
        ' GotSmallLineError is only read here. The warning reports lines left out while drawing,
        ' after all other work is done.
        If GotSmallLineError Then MsgBox("Some lines were too small for Revit to create and were omitted.", MsgBoxStyle.OkOnly, "Revit doesn't know how to draw small lines")
    End Sub

    ''' <summary>
    ''' Only Line commands are merged. Other commands pass through in their original order. A line
    ''' is dropped when a kept line on the same Input7 flag, with the same X (vertical) or the same
    ''' Y (horizontal), already covers its span. Otherwise it is lengthened in place by overlapping
    ''' collinear lines from the whole input list. The caller's command objects are changed
    ''' directly.
    ''' </summary>
    Private Function MergeDrawingCommandLines(ByVal MyDrawingCommandList As List(Of DrawingCommand)) As List(Of DrawingCommand)
        Dim NewList As New List(Of DrawingCommand)
        For Each MyCommand As DrawingCommand In MyDrawingCommandList
            If MyCommand.TypeName = "Line" Then
                Dim X1 As Double = MyCommand.Input1
                Dim Y1 As Double = MyCommand.Input2
                Dim X2 As Double = MyCommand.Input3
                Dim Y2 As Double = MyCommand.Input4
                ' Input values are read and written as text, and they convert to Double or Integer
                ' here because Option Strict is off. Lines only merge or cover each other when
                ' this flag matches.
                Dim LayerFlag As Integer = MyCommand.Input7

                Dim FoundInnerOuterLine As Boolean = False

                ' Only lines already kept in NewList are checked for cover, so the first line of
                ' any covering pair is always kept.
                For Each FoundListCommand As DrawingCommand In NewList
                    If FoundListCommand.TypeName = "Line" Then

                        Dim sX1 As Double = FoundListCommand.Input1
                        Dim sY1 As Double = FoundListCommand.Input2
                        Dim sX2 As Double = FoundListCommand.Input3
                        Dim sY2 As Double = FoundListCommand.Input4
                        Dim sLineStyle As String = FoundListCommand.Input5
                        Dim sLayerName As String = FoundListCommand.Input6
                        Dim sLayerFlag As Integer = FoundListCommand.Input7

                        If LayerFlag = sLayerFlag Then
                            ' The vertical cover test treats Input2 as the top and Input4 as the
                            ' bottom. For example, a line from 2 to 4 is dropped when a kept line
                            ' at the same X runs from 0 to 6.
                            If X1 = sX1 And X2 = sX2 And X1 = X2 And Y2 >= sY2 And Y1 <= sY1 Then
                                FoundInnerOuterLine = True
                                Exit For
                            ElseIf Y1 = sY1 And Y2 = sY2 And Y1 = Y2 And X1 >= sX1 And X2 <= sX2 Then
                                FoundInnerOuterLine = True
                                Exit For
                            End If
                        End If
                    End If
                Next

                If Not FoundInnerOuterLine Then
                    ' Vertical lines are assumed to run from Y1 at the top down to Y2, and
                    ' horizontal lines from X1 on the left to X2. A line stored the other way
                    ' round does not meet the overlap conditions.
                    Dim thisMaxX As Double = X2
                    Dim thisMaxY As Double = Y1
                    Dim thisMinX As Double = X1
                    Dim thisMinY As Double = Y2

                    ' The scan runs over the full original list, including the line itself and
                    ' lines already dropped, so a covered line can still stretch the one being
                    ' kept.
                    For Each CompareCommand As DrawingCommand In MyDrawingCommandList
                        If CompareCommand.TypeName = "Line" Then
                            Dim cX1 As Double = CompareCommand.Input1
                            Dim cY1 As Double = CompareCommand.Input2
                            Dim cX2 As Double = CompareCommand.Input3
                            Dim cY2 As Double = CompareCommand.Input4
                            Dim cLineStyle As String = CompareCommand.Input5
                            Dim cLayerName As String = CompareCommand.Input6
                            Dim cLayerFlag As Integer = CompareCommand.Input7

                            If LayerFlag = cLayerFlag Then
                                If (X1 = cX1 And X2 = cX2 And X1 = X2) Then 'Vertical
                                    If cY2 >= thisMinY And cY2 <= thisMaxY And cY1 > thisMaxY Then
                                        ' Example: a vertical line at X 0 from 5 down to 0, and
                                        ' another at X 0 from 8 down to 3. The second line's
                                        ' bottom, 3, lies within 0..5 and its top, 8, is above 5,
                                        ' so Input2 becomes "8". When the second line comes up
                                        ' later, it is covered by 0..8 and dropped.
                                        thisMaxY = cY1
                                        'Change command that is extended
                                        MyCommand.Input2 = CStr(thisMaxY)
                                    ElseIf cY1 >= thisMinY And cY1 <= thisMaxY And cY2 < thisMinY Then
                                        thisMinY = cY2
                                        'Change command that is extended
                                        MyCommand.Input4 = CStr(thisMinY)
                                    End If
                                ElseIf (Y1 = cY1 And Y2 = cY2 And Y1 = Y2) Then 'Horizontal
                                    ' A horizontal line grows to the right when another line
                                    ' starts inside its span and ends past it. It grows to the
                                    ' left in the mirrored case.
                                    If cX1 >= thisMinX And cX1 <= thisMaxX And cX2 > thisMaxX Then
                                        thisMaxX = cX2
                                        'Change command that is extended
                                        MyCommand.Input3 = CStr(thisMaxX)
                                    ElseIf cX2 >= thisMinX And cX2 <= thisMaxX And cX1 < thisMinX Then
                                        thisMinX = cX1
                                        'Change command that is extended
                                        MyCommand.Input1 = CStr(thisMinX)
                                    End If
                                End If
                            End If
                        End If
                    Next
                    ' The line is added after it has been lengthened, so later lines test for
                    ' cover against its extended span.
                    NewList.Add(MyCommand)
                End If
            Else
                'Not a line, just add to list
                NewList.Add(MyCommand)
            End If
        Next
        ' The returned list holds the same command objects as the input, minus dropped lines.
        Return NewList
    End Function

    ''' <summary>
    ''' Returns the path of the project history file,
    ''' "&lt;folder&gt;DraftXLProjectFiles_&lt;name&gt;.txt". The folder comes from the path stored
    ''' on the project; failing that, the model's own folder; then a folder the user picks; and
    ''' last, "BradeRia Files" under the user's documents. Returns "" when the document cannot be
    ''' read.
    ''' </summary>
    Private Function GetDraftXLFilePath() As String
        Dim ProjectFilesPath As String
        Dim CurrentRevitProjectPath As String
        Try
            ' For a workshared model, the central model's path is preferred over the local copy's
            ' path.
            If MyDoc.IsWorkshared Then
                If MyDoc.GetWorksharingCentralModelPath IsNot Nothing Then
                    CurrentRevitProjectPath = ModelPathUtils.ConvertModelPathToUserVisiblePath(MyDoc.GetWorksharingCentralModelPath)
                End If
            End If
        Catch ex As Exception
            MsgBox("Unable to access current document.  Please close the tool and try again." & vbCrLf & vbCrLf & "Error thrown: " & ex.Message,
                   MsgBoxStyle.OkOnly, "Revit Document Not Accessible")
            Return ""
        End Try
        Dim LocalRevitProjectPath As String = MyDoc.PathName
        Dim RevitProjectFilePath As String
        ' The folder and project name below come from the central path when there is one,
        ' otherwise from the document's own PathName.
        If CurrentRevitProjectPath <> Nothing Then RevitProjectFilePath = CurrentRevitProjectPath Else RevitProjectFilePath = LocalRevitProjectPath
        Dim intPosition As Integer
        Dim intLastSeparator As Integer
        Dim strProjectNumber As String
        ' The scan finds the last "\" or "/" in the path, counting positions from 1.
        For intPosition = 1 To Len(RevitProjectFilePath)
            If Mid(RevitProjectFilePath, intPosition, 1) = "\" Or Mid(RevitProjectFilePath, intPosition, 1) = "/" Then
                intLastSeparator = intPosition
            End If
        Next
        ProjectFilesPath = ""
        strProjectNumber = ""
        ' Example: "C:\Proj\12345.rvt" has its last separator at position 8. This gives the folder
        ' "C:\Proj\" and the name "12345.rvt", and dropping the last four characters leaves
        ' "12345". With no separator, both stay "".
        If Not intLastSeparator <= 0 Then
            ProjectFilesPath = Mid(RevitProjectFilePath, 1, intLastSeparator)
            strProjectNumber = Mid(RevitProjectFilePath, intLastSeparator + 1, Len(RevitProjectFilePath))
            strProjectNumber = Strings.Left(strProjectNumber, Len(strProjectNumber) - 4)
        End If

        'check for central folder path, etc from extensible storage
        Dim myValue As String = Nothing
        Try
            ' Obtain a data storage schema by its GUID.
            Dim gDelegateSchemaGUID As New System.Guid("DF0080CB-DA99-40DC-9415-E53F280AA1FD")
            ' The stored folder comes from extensible storage on the project information element,
            ' under a schema with a fixed GUID and one string field.
            Dim delegateSchema As Autodesk.Revit.DB.ExtensibleStorage.Schema = ExtensibleStorage.Schema.Lookup(gDelegateSchemaGUID)

            ' SchemaBuilder is used to access or create / modify a schema.
            Dim sb As New ExtensibleStorage.SchemaBuilder(gDelegateSchemaGUID)
            ' The builder is set up on every call, but Finish runs only when Lookup found no
            ' schema. An existing schema is never rebuilt.
            sb.SetReadAccessLevel(ExtensibleStorage.AccessLevel.Public)
            sb.SetWriteAccessLevel(ExtensibleStorage.AccessLevel.Vendor)
            sb.SetVendorId("RUSH")

            Dim fb2 As ExtensibleStorage.FieldBuilder
            fb2 = sb.AddSimpleField("RFSharedFilesPath", GetType(String))
            sb.SetSchemaName("RFProjects")
            If delegateSchema Is Nothing Then delegateSchema = sb.Finish()

            Dim cableEntity As New ExtensibleStorage.Entity(delegateSchema)
            Dim fieldCenterPoint As ExtensibleStorage.Field
            ' Gets a field from the schema by name.
            fieldCenterPoint = delegateSchema.GetField("RFSharedFilesPath")
            ' With no project information, this shows a message and leaves the function without
            ' building a path.
            If MyDoc.ProjectInformation Is Nothing Then

                MsgBox("No open project model found.  Please close this tool and open from a project.",
                       MsgBoxStyle.OkOnly, "Project Model Not Found")

                Exit Function
            End If
            ' eStorage handling, should not crash for legacy projects.
            Dim myEntity As Autodesk.Revit.DB.ExtensibleStorage.Entity = MyDoc.ProjectInformation.GetEntity(delegateSchema)
            ' A project that never stored this value has no usable entity. The checks and the
            ' empty Catch blocks let such projects fall through to the folder taken from the model
            ' path.
            If myEntity IsNot Nothing Then
                If myEntity.Schema IsNot Nothing Then
                    Try
                        If fieldCenterPoint IsNot Nothing Then
                            myValue = myEntity.Get(Of String)(fieldCenterPoint)

                            If myValue IsNot Nothing Then
                                ' A stored path may start with %UserProfile%, which is expanded
                                ' for the current user. A trailing backslash is added so the file
                                ' name can be appended directly.
                                If myValue.StartsWith("%UserProfile%") Then
                                    Dim MyUserProfile As String = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
                                    myValue = myValue.Replace("%UserProfile%", MyUserProfile)
                                End If
                                ProjectFilesPath = myValue
                                If Strings.Right(ProjectFilesPath, 1) <> "\" Then ProjectFilesPath = ProjectFilesPath & "\"
                            End If
                        End If

                    Catch ex As Exception

                    End Try
                End If
            End If

        Catch ex As Exception

        End Try
        ' Nothing and "" are treated alike from here on.
        If myValue Is Nothing Then myValue = ""
        'Back to no revit folder path
        If myValue = "" Then
            ' The user is asked for a folder only when nothing was stored and the model's own
            ' folder does not exist. If that folder exists, it is used as is.
            If Not IO.Directory.Exists(ProjectFilesPath) Then
                MsgBox("This tool cannot access the project central folder path.  Use the following dialog to select an alternate folder for storing project settings for all users on this project.",
                       MsgBoxStyle.OkOnly, "Central Folder Not Accessible")
                myValue = GetAndStoreUserSelectedProjectFilesPath(MyDoc)
                If myValue <> "" Then
                    If myValue.StartsWith("%UserProfile%") Then
                        Dim MyUserProfile As String = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
                        myValue = myValue.Replace("%UserProfile%", MyUserProfile)
                    End If
                    ProjectFilesPath = myValue
                    If Strings.Right(ProjectFilesPath, 1) <> "\" Then ProjectFilesPath = ProjectFilesPath & "\"
                Else
                    ' If the user picks no folder, the fallback is a fixed subfolder of My
                    ' Documents, created when missing.
                    Dim momFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
                    Dim MyDefaultUserDocumentsFolder As String = momFolder & "\BradeRia Files\"
                    If Not IO.Directory.Exists(MyDefaultUserDocumentsFolder) Then
                        Try
                            My.Computer.FileSystem.CreateDirectory(MyDefaultUserDocumentsFolder)
                        Catch ex As Exception
                            MsgBox("Unable to create folder: " & MyDefaultUserDocumentsFolder)
                        End Try
                    End If
                    ProjectFilesPath = MyDefaultUserDocumentsFolder
                End If
            End If
        End If

        ' For one specific user domain, paths containing "data1" (in any case) are converted by a
        ' FileRoutines helper before use.
        If System.Environment.UserDomainName.ToUpper = "TT" Then
            If ProjectFilesPath.ToLower.Contains("data1") Then ProjectFilesPath = FileRoutines.ConvertNetworkProjectPathToGarnetraDFSPath(ProjectFilesPath)
        End If

        ' A failure to create the folder only shows a message, and the path is still returned.
        If Not IO.Directory.Exists(ProjectFilesPath) Then
            Try
                My.Computer.FileSystem.CreateDirectory(ProjectFilesPath)
            Catch ex As Exception
                MsgBox("Unable to create folder: " & ProjectFilesPath)
            End Try
        End If
        ' The file name combines the folder and project name found above, for example
        ' "C:\Proj\DraftXLProjectFiles_12345.txt". The path is also shown on the form's label.
        Dim ProjectTextFilePath As String = ProjectFilesPath & "DraftXLProjectFiles_" & strProjectNumber & ".txt"
        ProjectPathLabel.Text = "Project Converted Files History Saved To: " & ProjectTextFilePath
        Return ProjectTextFilePath
    End Function

End Class
